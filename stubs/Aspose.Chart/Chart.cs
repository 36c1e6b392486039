// Stand-in for the chart renderer Aspose.Chart: holds the chart settings that the chart page sets,
// and Save draws a plain picture of them with System.Drawing: the title, a frame, and each series'
// values as bars, lines, areas or slices after its chart type, with an optional legend and labels.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;

namespace Aspose.Chart
{
	public enum ChartType { Bar, Line, Pie, StackBar, StackLine, StackArea, Area, StackArea100, Radar, Stock, VolumeStock,
		CandleStick, VolumeCandleStick, ScatterPlot, OHLC, StackPyramid, Pyramid, Doughnut, StackDoughnut, Funnel }
	public enum BorderType { None, Full, TopBottomLeftRight, TopRight, TopLeft, BottomLeft, BottomRight, BottomLeftTop,
		TopBottomRight, LeftTopRight, Top, Bottom, Left, Right }
	public enum GradientType { None, Horizontal, Vertical, DiagonalLeft, DiagonalRight }
	public enum LegendPositionType { Right, Left, Top, Bottom }
	public enum LayoutType { Bottom, Right }
	public enum DataLabelValueType { YValue, XValue, Percent, SeriesName }
	public enum LightStyleType { None, Simplistic, Realistic }
	public enum IntervalType { Auto, Numeric }

	public class Title
	{
		public string Text = "";
	}

	public class AxisLabel
	{
		public Color Color = Color.Black;
		public int FontAngle;
		public string Format = "";
	}

	public class Axis
	{
		public float Minimum, Maximum, Interval;
		public bool IsIntervalAutoCalc = true, IsMajorGridVisible = true;
		public IntervalType IntervalType;
		public AxisLabel DefaultLabel = new AxisLabel();
	}

	public class LegendBox
	{
		public bool IsVisible;
		public LegendPositionType LegendPositionType;
		public LayoutType LayoutType = LayoutType.Bottom;
	}

	public class FrameBorder
	{
		public BorderType BorderType = BorderType.Full;
		public Color BorderColor = Color.Black;
	}

	/// <summary>The palette's colours, repeated for any index.</summary>
	public class ColorPalette
	{
		private static readonly Color[] Colors = { Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod,
			Color.MediumPurple, Color.Sienna, Color.DeepPink, Color.Teal };

		public Color this[int index]
		{
			get { return Colors[index % Colors.Length]; }
		}
	}

	public class ChartArea
	{
		public bool IsThreeD, IsXAxisCrossingZero, IsYAxisCrossingZero, Cluster;
		public int Transparence = 255, AngleX, AngleY, Perspective;
		public float ThreeDFrameWidth;
		public Axis AxisX = new Axis(), AxisY = new Axis();
		public GradientType GradientType;
		public Color GradientBackColor = Color.White;
		public LegendBox LegendBox = new LegendBox();
		public LightStyleType LightStyle;
		public ColorPalette ColorPalette = new ColorPalette();
	}

	public class DataPoint
	{
		public double XValue;
		public double[] YValues = new double[1];
		public Color Color = Color.Empty;
		public int BorderWidth = 1;
		public bool IsLabelVisible;
		public DataLabelValueType LabelValue;
		public string LabelFormat = "";
	}

	public class DataPoints : List<DataPoint>
	{
		public void Add(double value)
		{
			Add(new DataPoint { XValue = Count, YValues = new[] { value } });
		}
	}

	public class CustomAttribute
	{
		public bool IsBarHorizontal;
	}

	public class ASeries
	{
		public string Name = "";
		public ChartType ChartType;
		public DataPoints DataPoints = new DataPoints();
		public DataPoint DefaultDataPoint = new DataPoint();
		public CustomAttribute CustomAttribute = new CustomAttribute();
	}

	public class NSeries : List<ASeries>
	{
	}

	public class Chart
	{
		public ChartArea ChartArea = new ChartArea();
		public List<Title> Titles = new List<Title>();
		public NSeries NSeries = new NSeries();
		public FrameBorder FrameBorder = new FrameBorder();
		public float Width = 400, Height = 300;
		public SmoothingMode SmoothingMode = SmoothingMode.Default;

		/// <summary>Draws the chart into a Width by Height picture and writes it to fileName.</summary>
		public void Save(string fileName, ImageFormat format)
		{
			using (Bitmap bitmap = new Bitmap(Math.Max(1, (int) Width), Math.Max(1, (int) Height)))
			using (Graphics g = Graphics.FromImage(bitmap))
			using (Font font = new Font(FontFamily.GenericSansSerif, 8f))
			{
				g.SmoothingMode = SmoothingMode == SmoothingMode.Invalid ? SmoothingMode.Default : SmoothingMode;
				Rectangle all = new Rectangle(0, 0, bitmap.Width, bitmap.Height);
				if (ChartArea.GradientType == GradientType.None)
					g.Clear(Color.White);
				else
					using (Brush back = new LinearGradientBrush(all, Color.White, ChartArea.GradientBackColor, Angle(ChartArea.GradientType)))
						g.FillRectangle(back, all);
				if (FrameBorder.BorderType != BorderType.None)
					using (Pen frame = new Pen(FrameBorder.BorderColor, 2))
						g.DrawRectangle(frame, 1, 1, bitmap.Width - 3, bitmap.Height - 3);
				using (Font titleFont = new Font(FontFamily.GenericSansSerif, 11f, FontStyle.Bold))
					foreach (Title title in Titles)
						g.DrawString(title.Text, titleFont, Brushes.Black, new RectangleF(0, 6, bitmap.Width, 20),
							new StringFormat { Alignment = StringAlignment.Center });
				// The legend is always drawn at the right, 90 pixels wide, because
				// LegendPositionType and LayoutType are never read in this stub, while
				// Aspose.Chart places the legend at the position that is set.
				int legendWidth = ChartArea.LegendBox.IsVisible ? 90 : 0;
				Rectangle plot = new Rectangle(50, 32, Math.Max(10, bitmap.Width - 70 - legendWidth), Math.Max(10, bitmap.Height - 60));
				// Nothing here reads IsThreeD, AngleX, AngleY, Perspective or LightStyle, so this
				// stub always draws a flat picture, whereas Aspose.Chart draws the chart in 3D
				// when IsThreeD is true.
				if (NSeries.Count > 0 && IsRound(NSeries[0].ChartType))
					DrawSlices(g, plot, NSeries[0]);
				else
					DrawPlot(g, font, plot);
				if (legendWidth > 0)
					for (int s = 0; s < NSeries.Count; s++)
					{
						using (Brush swatch = new SolidBrush(ChartArea.ColorPalette[s]))
							g.FillRectangle(swatch, plot.Right + 10, plot.Top + 16 * s, 10, 10);
						g.DrawString(NSeries[s].Name, font, Brushes.Black, plot.Right + 24, plot.Top + 16 * s - 2);
					}
				// A managed stream, so that the runtime maps the path (GDI+ would take it as it is).
				using (FileStream file = File.Create(fileName))
					bitmap.Save(file, format);
			}
		}

		private static bool IsRound(ChartType type)
		{
			return type == ChartType.Pie || type == ChartType.Doughnut || type == ChartType.StackDoughnut
				|| type == ChartType.Funnel || type == ChartType.Pyramid || type == ChartType.StackPyramid;
		}

		private static float Angle(GradientType type)
		{
			return type == GradientType.Horizontal ? 0f : type == GradientType.Vertical ? 90f : type == GradientType.DiagonalLeft ? 45f : 135f;
		}

		private Color PointColor(ASeries series, int seriesIndex, int pointIndex)
		{
			Color color = series.DataPoints[pointIndex].Color;
			return color.IsEmpty ? ChartArea.ColorPalette[seriesIndex] : color;
		}

		private static string Label(DataPoint point, DataPoint defaults)
		{
			// Every label shows the point's Y value, because LabelValue is ignored in this stub,
			// while Aspose.Chart shows the X value, the percent or the series name when one of
			// those is chosen.
			return point.YValues[0].ToString(defaults.LabelFormat, CultureInfo.InvariantCulture);
		}

		/// <summary>Pie-like types: one slice per point of the first series, sized by its value.</summary>
		private void DrawSlices(Graphics g, Rectangle plot, ASeries series)
		{
			double total = series.DataPoints.Sum(p => Math.Abs(p.YValues[0]));
			int size = Math.Min(plot.Width, plot.Height);
			Rectangle circle = new Rectangle(plot.Left + (plot.Width - size) / 2, plot.Top + (plot.Height - size) / 2, size, size);
			float start = 0;
			for (int i = 0; i < series.DataPoints.Count && total > 0; i++)
			{
				float sweep = (float) (360 * Math.Abs(series.DataPoints[i].YValues[0]) / total);
				using (Brush brush = new SolidBrush(PointColor(series, i, i)))
					g.FillPie(brush, circle, start, sweep);
				g.DrawPie(Pens.White, circle, start, sweep);
				start += sweep;
			}
			if (series.ChartType == ChartType.Doughnut || series.ChartType == ChartType.StackDoughnut)
				g.FillEllipse(Brushes.White, circle.Left + size / 4, circle.Top + size / 4, size / 2, size / 2);
		}

		/// <summary>Axes and every series as bars, lines or areas, scaled to the Y range.</summary>
		private void DrawPlot(Graphics g, Font font, Rectangle plot)
		{
			Axis y = ChartArea.AxisY;
			List<double> values = NSeries.SelectMany(s => s.DataPoints.Select(p => p.YValues[0])).ToList();
			double min = y.IsIntervalAutoCalc ? Math.Min(0, values.DefaultIfEmpty(0).Min()) : y.Minimum;
			double max = y.IsIntervalAutoCalc ? Math.Max(min + 1, values.DefaultIfEmpty(1).Max()) : y.Maximum;
			if (max <= min)
				max = min + 1;
			Func<double, float> toY = v => (float) (plot.Bottom - (Math.Max(min, Math.Min(max, v)) - min) / (max - min) * plot.Height);
			using (Pen grid = new Pen(Color.LightGray))
			using (Brush labelBrush = new SolidBrush(y.DefaultLabel.Color))
				for (int t = 0; t <= 4; t++)
				{
					double v = min + (max - min) * t / 4;
					if (ChartArea.AxisY.IsMajorGridVisible)
						g.DrawLine(grid, plot.Left, toY(v), plot.Right, toY(v));
					g.DrawString(v.ToString(y.DefaultLabel.Format, CultureInfo.InvariantCulture), font, labelBrush, 2, toY(v) - 6);
				}
			g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom);
			g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
			int count = NSeries.Count == 0 ? 0 : NSeries.Max(s => s.DataPoints.Count);
			if (count == 0)
				return;
			float step = (float) plot.Width / count;
			for (int s = 0; s < NSeries.Count; s++)
			{
				ASeries series = NSeries[s];
				PointF[] points = series.DataPoints.Select((p, i) => new PointF(plot.Left + step * (i + 0.5f), toY(p.YValues[0]))).ToArray();
				string type = series.ChartType.ToString();
				if (type.Contains("Line") || type.Contains("Stock") || type.Contains("Candle") || type == "Radar" || type == "ScatterPlot" || type == "OHLC")
				{
					using (Pen pen = new Pen(ChartArea.ColorPalette[s], Math.Max(1, series.DefaultDataPoint.BorderWidth)))
						if (points.Length > 1 && type != "ScatterPlot")
							g.DrawLines(pen, points);
					for (int i = 0; i < points.Length; i++)
						using (Brush brush = new SolidBrush(PointColor(series, s, i)))
							g.FillEllipse(brush, points[i].X - 3, points[i].Y - 3, 6, 6);
				}
				else if (type.Contains("Area"))
				{
					List<PointF> polygon = new List<PointF>(points);
					polygon.Add(new PointF(points[points.Length - 1].X, toY(0)));
					polygon.Add(new PointF(points[0].X, toY(0)));
					using (Brush brush = new SolidBrush(Color.FromArgb(ChartArea.Transparence, ChartArea.ColorPalette[s])))
						g.FillPolygon(brush, polygon.ToArray());
				}
				else
				{
					// Stacked types are drawn unstacked here: each series gets its own vertical
					// bar beside the others, and IsBarHorizontal is never read, whereas
					// Aspose.Chart stacks the series of StackBar on one another.
					float width = step * 0.8f / NSeries.Count;
					for (int i = 0; i < points.Length; i++)
						using (Brush brush = new SolidBrush(PointColor(series, s, i)))
							g.FillRectangle(brush, plot.Left + step * i + step * 0.1f + width * s, Math.Min(points[i].Y, toY(0)),
								Math.Max(1, width - 1), Math.Abs(toY(0) - points[i].Y));
				}
				if (series.DefaultDataPoint.IsLabelVisible)
					for (int i = 0; i < points.Length; i++)
						g.DrawString(Label(series.DataPoints[i], series.DefaultDataPoint), font, Brushes.Black, points[i].X - 10, points[i].Y - 14);
			}
		}
	}
}
