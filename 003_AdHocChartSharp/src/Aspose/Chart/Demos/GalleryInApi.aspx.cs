/*
 * Renders a chart image from a data view kept in session on every request, and lets the user tune
 * it through form controls before passing the image on. Page_Load creates a fresh Chart, fills the
 * numeric-column list on the first visit, and calls BindData. BindData reads the controls,
 * corrects some inputs per chart type, lets ConfigCustomAttributes and ConfigCommonProperties show
 * or hide the type-specific controls, and adds the requested series. The chart is saved as a
 * uniquely named PNG under Temp and shown through Image1. The two buttons send the browser on to
 * Word.aspx, and Button2 first stores the image's server path in session.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.IO;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using Aspose.Chart;
using Aspose.ASPXpand;

namespace Aspose.Chart.Demos
{
	/// <summary>
	/// Keeps no chart between requests: each request builds a new one from the posted control
	/// values and the session, so every setting must be readable from those.
	/// </summary>
	public class GalleryInApi : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		protected System.Web.UI.WebControls.TextBox TextBox16;
		protected System.Web.UI.WebControls.Label Label58;
		protected System.Web.UI.WebControls.CheckBox CheckBox19;
		protected System.Web.UI.WebControls.Label Label59;
		protected System.Web.UI.WebControls.Label Label60;
		protected System.Web.UI.WebControls.Label Label61;
		protected System.Web.UI.WebControls.TextBox TextBox18;
		protected System.Web.UI.WebControls.DropDownList DropDownList17;
		protected System.Web.UI.WebControls.DropDownList DropDownList18;
		protected System.Web.UI.WebControls.Label Label47;
		protected System.Web.UI.WebControls.DropDownList DropDownList19;
		protected System.Web.UI.WebControls.Image Image1;
		protected System.Web.UI.WebControls.Label Label1;
		protected System.Web.UI.WebControls.DropDownList DropDownList1;
		protected System.Web.UI.WebControls.Label Label33;
		protected System.Web.UI.WebControls.DropDownList Dropdownlist9;
		protected System.Web.UI.WebControls.Label Label40;
		protected System.Web.UI.WebControls.DropDownList Dropdownlist5;
		protected System.Web.UI.WebControls.Label Label45;
		protected System.Web.UI.WebControls.DropDownList DropDownList12;
		protected System.Web.UI.WebControls.Label Label44;
		protected System.Web.UI.WebControls.DropDownList DropDownList14;
		protected System.Web.UI.WebControls.Label Label52;
		protected System.Web.UI.WebControls.DropDownList Dropdownlist23;
		protected System.Web.UI.WebControls.Label Label54;
		protected System.Web.UI.WebControls.DropDownList DropDownList10;
		protected System.Web.UI.WebControls.Label LabelSeriesCount;
		protected System.Web.UI.WebControls.TextBox TextBoxSeriesCount;
		protected System.Web.UI.WebControls.Label Label3;
		protected System.Web.UI.WebControls.TextBox TextBoxPointCount;
		protected System.Web.UI.WebControls.Label Label4;
		protected System.Web.UI.WebControls.TextBox TextBoxMinY;
		protected System.Web.UI.WebControls.Label Label5;
		protected System.Web.UI.WebControls.TextBox TextBoxMaxY;
		protected System.Web.UI.WebControls.Label Label53;
		protected System.Web.UI.WebControls.TextBox TextBox17;
		protected System.Web.UI.WebControls.Label Label51;
		protected System.Web.UI.WebControls.TextBox TextBox15;
		protected System.Web.UI.WebControls.Label Label3D;
		protected System.Web.UI.WebControls.CheckBox CheckBox3D;
		protected System.Web.UI.WebControls.Label Label43;
		protected System.Web.UI.WebControls.TextBox Textbox19;
		protected System.Web.UI.WebControls.Label Label62;
		protected System.Web.UI.WebControls.TextBox Textbox20;
		protected System.Web.UI.WebControls.Label Label63;
		protected System.Web.UI.WebControls.CheckBox CheckBox21;
		protected System.Web.UI.WebControls.Label Label64;
		protected System.Web.UI.WebControls.TextBox Textbox21;
		protected System.Web.UI.WebControls.Label Label65;
		protected System.Web.UI.WebControls.TextBox Textbox22;
		protected System.Web.UI.WebControls.Label Label66;
		protected System.Web.UI.WebControls.DropDownList Dropdownlist11;
		protected System.Web.UI.WebControls.Label Label48;
		protected System.Web.UI.WebControls.CheckBox CheckBox20;
		protected System.Web.UI.WebControls.Label Label41;
		protected System.Web.UI.WebControls.CheckBox Checkbox25;
		protected System.Web.UI.WebControls.Label Label46;
		protected System.Web.UI.WebControls.CheckBox CheckBox8;
		protected System.Web.UI.WebControls.Label Label57;
		protected System.Web.UI.WebControls.DropDownList DropDownList13;
		protected System.Web.UI.WebControls.Label Label49;
		protected System.Web.UI.WebControls.TextBox TextBox13;
		protected System.Web.UI.WebControls.Label Label50;
		protected System.Web.UI.WebControls.TextBox TextBox14;
		protected System.Web.UI.WebControls.Label Label42;
		protected System.Web.UI.WebControls.TextBox TextBox12;
		protected System.Web.UI.WebControls.Label Label55;
		protected System.Web.UI.WebControls.DropDownList DropDownList15;
		protected System.Web.UI.WebControls.Label Label7;
		protected System.Web.UI.WebControls.TextBox TextBox1;
		protected System.Web.UI.WebControls.Label Label56;
		protected System.Web.UI.WebControls.DropDownList DropDownList16;
		protected System.Web.UI.WebControls.Label Label20;
		protected System.Web.UI.WebControls.TextBox TextBox2;
		protected System.Web.UI.WebControls.Label Label8;
		protected System.Web.UI.WebControls.TextBox TextBox3;
		protected System.Web.UI.WebControls.Label Label21;
		protected System.Web.UI.WebControls.DropDownList DropDownList2;
		protected System.Web.UI.WebControls.Label Label9;
		protected System.Web.UI.WebControls.DropDownList DropDownList3;
		protected System.Web.UI.WebControls.Label Label22;
		protected System.Web.UI.WebControls.TextBox TextBox4;
		protected System.Web.UI.WebControls.Label Label10;
		protected System.Web.UI.WebControls.TextBox TextBox5;
		protected System.Web.UI.WebControls.Label Label23;
		protected System.Web.UI.WebControls.TextBox TextBox6;
		protected System.Web.UI.WebControls.Label Label2;
		protected System.Web.UI.WebControls.TextBox TextBox10;
		protected System.Web.UI.WebControls.Label Label11;
		protected System.Web.UI.WebControls.DropDownList DropDownList4;
		protected System.Web.UI.WebControls.Label Label24;
		protected System.Web.UI.WebControls.CheckBox CheckBox1;
		protected System.Web.UI.WebControls.Label Label19;
		protected System.Web.UI.WebControls.CheckBox CheckBox16;
		protected System.Web.UI.WebControls.Label Label12;
		protected System.Web.UI.WebControls.CheckBox CheckBox2;
		protected System.Web.UI.WebControls.Label Label25;
		protected System.Web.UI.WebControls.CheckBox CheckBox3;
		protected System.Web.UI.WebControls.Label Label13;
		protected System.Web.UI.WebControls.CheckBox CheckBox4;
		protected System.Web.UI.WebControls.Label Label26;
		protected System.Web.UI.WebControls.CheckBox CheckBox5;
		protected System.Web.UI.WebControls.Label Label27;
		protected System.Web.UI.WebControls.CheckBox CheckBox7;
		protected System.Web.UI.WebControls.Label Label16;
		protected System.Web.UI.WebControls.CheckBox CheckBox10;
		protected System.Web.UI.WebControls.Label Label31;
		protected System.Web.UI.WebControls.CheckBox CheckBox15;
		protected System.Web.UI.WebControls.Label Label32;
		protected System.Web.UI.WebControls.CheckBox CheckBox17;
		protected System.Web.UI.WebControls.Label Label6;
		protected System.Web.UI.WebControls.CheckBox CheckBox18;
		protected System.Web.UI.WebControls.Label Label14;
		protected System.Web.UI.WebControls.CheckBox CheckBox6;
		protected System.Web.UI.WebControls.Label Label15;
		protected System.Web.UI.WebControls.TextBox TextBox11;
		protected System.Web.UI.WebControls.Label Label28;
		protected System.Web.UI.WebControls.CheckBox CheckBox9;
		protected System.Web.UI.WebControls.Label Label29;
		protected System.Web.UI.WebControls.CheckBox CheckBox11;
		protected System.Web.UI.WebControls.Label Label17;
		protected System.Web.UI.WebControls.CheckBox CheckBox12;
		protected System.Web.UI.WebControls.Label Label30;
		protected System.Web.UI.WebControls.CheckBox CheckBox13;
		protected System.Web.UI.WebControls.Label Label18;
		protected System.Web.UI.WebControls.CheckBox CheckBox14;
		protected System.Web.UI.WebControls.Label Label34;
		protected System.Web.UI.WebControls.DropDownList DropDownList6;
		protected System.Web.UI.WebControls.Label Label35;
		protected System.Web.UI.WebControls.DropDownList DropDownList7;
		protected System.Web.UI.WebControls.Label Label36;
		protected System.Web.UI.WebControls.TextBox TextBox7;
		protected System.Web.UI.WebControls.Label Label37;
		protected System.Web.UI.WebControls.TextBox TextBox8;
		protected System.Web.UI.WebControls.Label Label38;
		protected System.Web.UI.WebControls.DropDownList DropDownList8;
		protected System.Web.UI.WebControls.Label Label39;
		protected System.Web.UI.WebControls.TextBox TextBox9;
		/// <summary>
		/// Holds this page in a variable because XLib.WriteJava takes the page by ref, and a ref
		/// argument must be a variable rather than the Page property.
		/// </summary>
		private System.Web.UI.Page pg;
		protected System.Web.UI.WebControls.Button Button1;
		protected System.Web.UI.WebControls.Button Button2;

		protected System.Web.UI.WebControls.Label Label67;
		/// <summary>
		/// Set from Session["ChartDataSet"] on each load, so that entry must hold a DataView before
		/// this page runs. Rows are read through its Table, so every row of the underlying table is
		/// charted, whatever the view's filter or sort.
		/// </summary>
		private System.Data.DataView dv;
		protected System.Web.UI.WebControls.DropDownList ddl1Field;
		/// <summary>
		/// Written by BindData from TextBoxSeriesCount, and forced to 1 for the stacked and area
		/// types, before ConfigCustomAttributes reads it to decide whether the multi-series Bar and
		/// Line options appear.
		/// </summary>
		private int seriesCount;

		/// <summary>
		/// Runs on every request, postbacks included. On a button postback it runs before the click
		/// handler, so the image a click refers to is the one made in this same request.
		/// </summary>
		private void Page_Load(object sender, System.EventArgs e)
		{
			pg=this.Page ;
			// With Refresh=true in the request, script text that sends the parent window to
			// InsertChart.aspx is handed to XLib.WriteJava; the chart is still built below.
			if(Request["Refresh"]=="true")XLib.WriteJava(ref pg,"parent.location='InsertChart.aspx'","ASPOSEChart1"); 

			Chart chart = new Chart();
			// BindData reads CheckBox3D again for the title, the transparency and the 3D view
			// settings.
			if(CheckBox3D.Checked) 
				chart.ChartArea.IsThreeD=true;
			dv = (System.Data.DataView)Session["ChartDataSet"];
			// The column list is filled only on the first visit; on postbacks it keeps the user's
			// choice. BindData reads its selected item either way, so the table needs at least one
			// numeric column.
			if(!this.Page.IsPostBack)
				LoadDDList();
			BindData(chart); 
			// The chart is drawn at the Image control's width and height values, so the PNG
			// matches the box it is shown in.
			double imgWidth=Image1.Width.Value;
			double imgHeight=Image1.Height.Value;
			chart.Width=(float)imgWidth;
			chart.Height=(float)imgHeight;

			//Save image to local directory
			string subPath = MapPath("Temp");
			// The GUID prefix gives each request its own file name, which keeps concurrent users'
			// images apart. The Temp folder under this page's directory must exist, because
			// Directory.GetFiles below throws if it does not.
			string generatedImageFile = subPath+"\\"
				+Guid.NewGuid().ToString()+"AsposeChartTemp.png";
      
			// Delete former Aspose temp files.
			string[] tempAsposeImages = Directory.GetFiles(subPath,@"*AsposeChartTemp.png");
      
			// A file in Temp that matches the pattern is removed, whichever request made it, once it
			// is older than the session timeout: a newer one may still be awaited by another user's
			// browser or Word page. A file that cannot be deleted (locked, say) is skipped by the
			// catch, and the loop goes on.
			for (int i=0; i<tempAsposeImages.Length; i++)
			{
				try
				{
					if(File.GetLastWriteTime(tempAsposeImages[i]) < DateTime.Now.AddMinutes(-Session.Timeout))
						File.Delete(tempAsposeImages[i]);
				}
				catch(Exception)
				{
				}
			}

			// Save writes the PNG at the size set above, so everything BindData configured must
			// already be in place.
			chart.Save(generatedImageFile,ImageFormat.Png);

			// The backslash is kept. For a file C:\site\Temp\xAsposeChartTemp.png, i2 is the
			// position of the last backslash and imgURL is "\xAsposeChartTemp.png".
			int i2=generatedImageFile.LastIndexOf("\\");
			string imgURL=generatedImageFile.Substring(i2);

			// The URL becomes "./Temp\" plus the file name. Button2_Click strips exactly these
			// first seven characters to recover the bare file name, so the two must change
			// together.
			Image1.ImageUrl = "./Temp"+imgURL;
		}

		/// <summary>
		/// Lists only Decimal, Double, Int32 and Int16 columns, so the value loop in BindData can parse the
		/// chosen column as a number.
		/// </summary>
		private void LoadDDList()
		{
			foreach(DataColumn dc in dv.Table.Columns)
			{
				// BindData later uses each item's text both in IsNull and in IndexOf on the
				// table's columns.
				if(dc.DataType == typeof(System.Decimal) || dc.DataType == typeof(System.Double) || dc.DataType == typeof(System.Int32) || dc.DataType == typeof(System.Int16))
					ddl1Field.Items.Add(dc.ToString());
			}
		}
		/// <summary>
		/// Reads every option control, configures the passed chart and appends the series. It
		/// writes corrected values back into TextBoxMinY, TextBoxPointCount and TextBoxSeriesCount,
		/// so the next postback starts from them. Any int.Parse, float.Parse or Enum.Parse here
		/// throws on text it cannot read, and nothing here catches it.
		/// </summary>
		private void BindData(Chart chart)
		{
			bool threeDChart = CheckBox3D.Checked;
			string chartType = DropDownList1.SelectedItem.Text;

			// Add Title
			Title tit = new Title();
			// The list text is used as it stands: a 2D Pie gets the title "2D Pie".
			if(threeDChart)
				tit.Text = "3D " + chartType;
			else
				tit.Text = "2D " + chartType;
			chart.Titles.Add(tit);

			seriesCount = int.Parse (TextBoxSeriesCount.Text);
			int pointCount = int.Parse (TextBoxPointCount.Text);
			float minY = float.Parse (TextBoxMinY.Text);
			float maxY = float.Parse (TextBoxMaxY.Text);

			// Some special chart process.
			if(chartType.ToLower() == "bar" && CheckBox18.Checked)
			{
				// A Bar with CheckBox18 checked keeps a negative minimum: 10 becomes -10, is
				// written back, and both axes cross at zero. Every other type turns a negative
				// minimum positive, so -10 becomes 10. A Bar without CheckBox18 keeps whatever
				// sign was typed.
				if(minY > 0)
				{
					minY = - minY;
					TextBoxMinY.Text = minY.ToString();
				}
				chart.ChartArea.IsXAxisCrossingZero = true;
				chart.ChartArea.IsYAxisCrossingZero = true;
			}
			else if(chartType.ToLower() != "bar" &&  minY < 0)
			{
				minY = - minY;
				TextBoxMinY.Text = minY.ToString();
			}

			int crossWise = 1;
			if(chartType == ChartType.Pie.ToString() || chartType == ChartType.ScatterPlot.ToString())
			{
				crossWise = 2;
			}
			else if(chartType == ChartType.StackBar.ToString() 
				|| chartType == ChartType.StackArea.ToString()
				|| chartType == ChartType.StackLine.ToString())
			{
				crossWise = 4;
				// The three stacked types are drawn as one series whatever count was typed, with
				// an opaque chart area (Transparence 255); the 3D rule below overrides that to
				// 200.
				seriesCount = 1;
				chart.ChartArea.Transparence = 255;
			}
			else if(chartType == ChartType.Area.ToString() || chartType == ChartType.StackArea100.ToString())
			{
				// Area and StackArea100 also use a single series and need at least five points: a
				// typed 3 becomes 5 and the box is updated.
				seriesCount = 1;
				crossWise = pointCount;
				if(pointCount < 5)
				{
					pointCount = 5;
					TextBoxPointCount.Text = "5";
				}
			}
			// Runs after the type rules, so in 3D every type, stacked ones included, ends with
			// Transparence 200.
			if(threeDChart)
				chart.ChartArea.Transparence = 200;

			// The grid boxes are shown for Bar charts only (by ConfigCustomAttributes, which runs
			// later), so a box left checked counts only while the chart is a Bar.
			if(chartType.ToLower() == "bar" && (CheckBox3.Checked || CheckBox4.Checked))
			{
				chart.ChartArea.AxisX.IsMajorGridVisible = false;
				chart.ChartArea.AxisY.IsMajorGridVisible = false;
			}

			// Shows the effective count: a 4 typed for a StackBar is shown back as 1.
			TextBoxSeriesCount.Text = seriesCount.ToString();

			// Case-insensitive parse of the list text into ChartType. The two config calls must
			// come before the series loop, which reads CheckBox12.Visible, Label54.Visible and
			// Checkbox25.Checked as they leave them. ConfigCustomAttributes also relies on
			// seriesCount having been updated above.
			ChartType type = (ChartType)System.Enum.Parse(typeof(ChartType),chartType, true);
			ConfigCustomAttributes(type);
			ConfigCommonProperties(type);

			// Config Axis.
			Axis axisY = chart.ChartArea.AxisY;
			// With CheckBox20 checked, the library picks the Y range. Unchecked, the minimum,
			// maximum and interval come from TextBox13, TextBox14 and TextBox12.
			axisY.IsIntervalAutoCalc = CheckBox20.Checked;
			if(!axisY.IsIntervalAutoCalc)
			{
				axisY.Minimum = float.Parse(TextBox13.Text);
				axisY.Maximum = float.Parse(TextBox14.Text);
				axisY.Interval = float.Parse(TextBox12.Text);
			}
			// Y axis labels.
			System.Drawing.ColorConverter cc = new System.Drawing.ColorConverter();
			// ColorConverter reads the list text as a color, such as "Red". The angle box must
			// hold an integer, and the format list text is passed through unchanged.
			axisY.DefaultLabel.Color = (System.Drawing.Color)cc.ConvertFromString(DropDownList14.SelectedItem.Text);
			axisY.DefaultLabel.FontAngle = int.Parse(TextBox15.Text);
			axisY.DefaultLabel.Format = Dropdownlist23.SelectedItem.Text;

			// other settings
			int borderWidth = int.Parse(TextBox17.Text);
			chart.FrameBorder.BorderType = (BorderType)System.Enum.Parse(typeof(BorderType), Dropdownlist9.SelectedItem.Text, true);
			// The listed border types keep the chart's own border color; every other type gets a
			// gray border.
			if(chart.FrameBorder.BorderType == BorderType.Full || chart.FrameBorder.BorderType == BorderType.TopBottomLeftRight
				|| chart.FrameBorder.BorderType == BorderType.TopRight || chart.FrameBorder.BorderType == BorderType.TopLeft
				|| chart.FrameBorder.BorderType == BorderType.BottomLeft || chart.FrameBorder.BorderType == BorderType.BottomRight
				|| chart.FrameBorder.BorderType == BorderType.BottomLeftTop || chart.FrameBorder.BorderType == BorderType.TopBottomRight
				|| chart.FrameBorder.BorderType == BorderType.LeftTopRight)
			{}
			else
				chart.FrameBorder.BorderColor = Color.Gray;
			// Only the gradient type is chosen by the user; its back color is fixed to light blue.
			chart.ChartArea.GradientType = (GradientType)System.Enum.Parse(typeof( GradientType ), Dropdownlist5.SelectedItem.Text, true);
			chart.ChartArea.GradientBackColor = Color.LightBlue;
			chart.ChartArea.LegendBox.IsVisible = CheckBox8.Checked;
			// The legend position is read only while the legend is on. A Top or Bottom position
			// also switches the legend to LayoutType.Right.
			if(CheckBox8.Checked)
			{
				chart.ChartArea.LegendBox.LegendPositionType = (LegendPositionType)System.Enum.Parse(typeof(LegendPositionType), DropDownList13.SelectedItem.Text, true);
				if(chart.ChartArea.LegendBox.LegendPositionType == LegendPositionType.Top || chart.ChartArea.LegendBox.LegendPositionType == LegendPositionType.Bottom)
					chart.ChartArea.LegendBox.LayoutType = LayoutType.Right;
			}
			{
				// The position picker is shown only while the legend box is checked.
				Label57.Visible  = CheckBox8.Checked;
				DropDownList13.Visible = CheckBox8.Checked;
			}

			// Another settings.
			chart.SmoothingMode   = (System.Drawing.Drawing2D.SmoothingMode)System.Enum.Parse(typeof(System.Drawing.Drawing2D.SmoothingMode), DropDownList12.SelectedItem.Text, true);

			// 3D Properties.
			if(CheckBox3D.Checked)
			{
				// Read only in 3D mode. All four boxes must hold integers, and the light style
				// text must name a LightStyleType member.
				chart.ChartArea.AngleX = int.Parse(Textbox19.Text);
				chart.ChartArea.AngleY = int.Parse(Textbox20.Text);
				chart.ChartArea.Cluster = CheckBox21.Checked;
				chart.ChartArea.Perspective = int.Parse(Textbox21.Text);
				chart.ChartArea.ThreeDFrameWidth = int.Parse(Textbox22.Text);
				chart.ChartArea.LightStyle = (LightStyleType)System.Enum.Parse(typeof(LightStyleType), Dropdownlist11.SelectedItem.Text,true);
			}

			// Every series gets the same values, taken from the one column chosen in ddl1Field.
			// Only the name differs, "ASeries 0", "ASeries 1", and so on.
			for(int s=0 ; s<seriesCount ; s++)
			{
				// A fresh series is built on each pass. Its settings come from the same controls,
				// so series differ only in name and, with per-series coloring, in color.
				ASeries ser = new ASeries();
				ser.DefaultDataPoint.BorderWidth = borderWidth;

				// For label.
				Label55.Visible = Checkbox25.Checked;
				Label56.Visible = Checkbox25.Checked;
				DropDownList15.Visible = Checkbox25.Checked;
				DropDownList16.Visible = Checkbox25.Checked;
				// When the value-label box is checked, labels show with the value type from
				// DropDownList15 and the format text from DropDownList16. For Area and
				// StackArea100, ConfigCommonProperties has already cleared this box, so those
				// types get no labels here.
				if( Checkbox25.Checked)
				{
					ser.DefaultDataPoint.IsLabelVisible = true;
					ser.DefaultDataPoint.LabelValue=(DataLabelValueType)System.Enum.Parse(typeof(DataLabelValueType), DropDownList15.SelectedItem.Text, true);
					ser.DefaultDataPoint.LabelFormat = DropDownList16.SelectedItem.Text;
				}
				ser.ChartType = type;
				// CheckBox12 is made visible only for CandleStick and VolumeCandleStick, so a
				// check left in it turns labels on just for those types.
				if(CheckBox12.Visible && CheckBox12.Checked)
					ser.DefaultDataPoint.IsLabelVisible = true;
				ser.Name = "ASeries " + s;

				for(int i =0 ; i<dv.Table.Rows.Count ; i++)
				{
					// A row without a value in the chosen column is left out. Each other cell goes
					// through ToString and double.Parse, which follows the server culture.
					if(dv.Table.Rows[i].IsNull(ddl1Field.SelectedItem.Text))
						continue;
					double number = double.Parse(dv.Table.Rows[i].ItemArray.GetValue (dv.Table.Columns.IndexOf (ddl1Field.SelectedItem.Text)).ToString());
					// Set inside the row loop, so it applies only when at least one row has a
					// value in the chosen column.
					chart.ChartArea.AxisX.IntervalType = IntervalType.Numeric;
					ser.DataPoints.Add(number);

				}
				GetCustomAttributes(ser);

				// Label54 is visible for every type except Area and StackArea100. Choice 1 colors
				// all of a series' points with the palette entry at that series' position, because
				// NSeries.Count equals s before this series is added: the third series takes
				// ColorPalette[2]. Choice 2 gives point i ColorPalette[i], so colors vary within a
				// series. Choice 0 leaves the library colors.
				if(Label54.Visible)
				{
					if(DropDownList10.SelectedIndex == 1)
						for(int i=0 ; i<ser.DataPoints.Count ; i++)
							ser.DataPoints[i].Color = chart.ChartArea.ColorPalette[chart.NSeries.Count];
					else if(DropDownList10.SelectedIndex == 2)
						for(int i=0 ; i<ser.DataPoints.Count ; i++)
						{
							ser.DataPoints[i].Color = chart.ChartArea.ColorPalette[i];
						}
				}
				// The series is added only after coloring, which keeps the count used above equal
				// to this series' index.
				chart.NSeries.Add(ser);
			}
		}

		/// <summary>
		/// Returns 0 when there is no series. Otherwise it returns 1 if the first series' point at
		/// index is positive, and 2 if it is zero or negative. A horizontal bar series is judged by
		/// X value, any other by its first Y value: a vertical point with YValues[0] = -3 gives 2.
		/// </summary>
		private int GetStackBarDataState(NSeries nseries, int index)
		{
			if(nseries.Count == 0)
				return 0;
			ASeries ser = nseries[0];
			if(ser.CustomAttribute.IsBarHorizontal)
			{
				if(ser.DataPoints[index].XValue > 0)
					return 1;
				else
					return 2;
			}
			else
			{
				if(ser.DataPoints[index].YValues[0] > 0)
					return 1;
				else
					return 2;
			}
		}

		private void GetCustomAttributes(ASeries ser)
		{
		}

		/// <summary>
		/// Hides every type-specific control first, so a control ends up visible only if the 3D
		/// rule or the chosen type's case shows it again.
		/// </summary>
		private void ConfigCustomAttributes(ChartType chartType)
		{
			// First set all config controls to non-visible state.
			Label2.Visible = false;
			Label6.Visible = false;
			Label7.Visible = false;
			Label8.Visible = false;
			Label9.Visible = false;
			Label10.Visible = false;
			Label11.Visible = false;
			Label12.Visible = false;
			Label13.Visible = false;
			Label14.Visible = false;
			Label15.Visible = false;
			Label16.Visible = false;
			Label17.Visible = false;
			Label18.Visible = false;
			Label19.Visible = false;
			Label20.Visible = false;
			Label21.Visible = false;
			Label22.Visible = false;
			Label23.Visible = false;
			Label24.Visible = false;
			Label25.Visible = false;
			Label26.Visible = false;
			Label27.Visible = false;
			Label28.Visible = false;
			Label29.Visible = false;
			Label30.Visible = false;
			Label31.Visible = false;
			Label32.Visible = false;
			Label34.Visible = false;
			Label35.Visible = false;
			Label36.Visible = false;
			Label37.Visible = false;
			Label38.Visible = false;
			Label39.Visible = false;
			CheckBox1.Visible = false;
			CheckBox2.Visible = false;
			CheckBox3.Visible = false;
			CheckBox4.Visible = false;
			CheckBox5.Visible = false;
			CheckBox6.Visible = false;
			CheckBox7.Visible = false;
			CheckBox9.Visible = false;
			CheckBox10.Visible = false;
			CheckBox11.Visible = false;
			CheckBox12.Visible = false;
			CheckBox13.Visible = false;
			CheckBox14.Visible = false;
			CheckBox15.Visible = false;
			CheckBox16.Visible = false;
			CheckBox17.Visible = false;
			CheckBox18.Visible = false;

			DropDownList2.Visible = false;
			DropDownList3.Visible = false;
			DropDownList4.Visible = false;
			DropDownList6.Visible = false;
			DropDownList7.Visible = false;
			DropDownList8.Visible = false;

			TextBox1.Visible = false;
			TextBox2.Visible = false;
			TextBox3.Visible = false;
			TextBox4.Visible = false;
			TextBox5.Visible = false;
			TextBox6.Visible = false;
			TextBox7.Visible = false;
			TextBox8.Visible = false;
			TextBox9.Visible = false;
			TextBox10.Visible = false;
			TextBox11.Visible = false;
			Label43.Visible = false;
			Label62.Visible = false;
			Label63.Visible = false;
			Label64.Visible = false;
			Label65.Visible = false;
			Label66.Visible = false;
			Textbox19.Visible = false;
			Textbox20.Visible = false;
			Textbox21.Visible = false;
			Textbox22.Visible = false;
			CheckBox21.Visible = false;
			Dropdownlist11.Visible = false;

			// 3D config properties.
			if(CheckBox3D.Checked && 
				chartType != ChartType.VolumeCandleStick && 
				chartType != ChartType.CandleStick && 
				chartType != ChartType.Area &&
				chartType != ChartType.StackArea100 &&
				chartType != ChartType.Doughnut &&
				chartType != ChartType.StackDoughnut)
			{
				// The 3D view controls appear only in 3D mode, and not for VolumeCandleStick,
				// CandleStick, Area, StackArea100, Doughnut or StackDoughnut.
				Label43.Visible = true;
				Label62.Visible = true;
				Label63.Visible = true;
				Label64.Visible = true;
				Label65.Visible = true;
				Label66.Visible = true;
				Textbox19.Visible = true;
				Textbox20.Visible = true;
				Textbox21.Visible = true;
				Textbox22.Visible = true;
				CheckBox21.Visible = true;
				Dropdownlist11.Visible = true;
			}

			// Types with no case here keep only what the 3D rule showed.
			switch (chartType)
			{
				case ChartType.Bar:
					Label24.Visible = true;
					Label12.Visible = true;
					Label25.Visible = true;
					Label13.Visible = true;
					Label19.Visible = true;
					CheckBox1.Visible = true;
					CheckBox2.Visible = true;
					CheckBox3.Visible = true;
					CheckBox4.Visible = true;
					CheckBox16.Visible = true;

					// The Bar stacking options need two or more series; with one, only the grid
					// checkboxes and their labels stay. With two or more, CheckBox1 and CheckBox16
					// lock each other: checking one disables the other.
					if(seriesCount < 2)
					{
						Label12.Visible = false;
						Label24.Visible = false;
						Label19.Visible = false;
						CheckBox1.Visible = false;
						CheckBox2.Visible = false;
						CheckBox16.Visible = false;
					}
					else
					{
						Label12.Visible = true;
						Label24.Visible = true;
						Label19.Visible = true;
						CheckBox1.Visible = true;
						CheckBox2.Visible = true;
						CheckBox16.Visible = true;
						if(CheckBox1.Checked)
							CheckBox16.Enabled = false;
						else
							CheckBox16.Enabled = true;
						if(CheckBox16.Checked)
							CheckBox1.Enabled = false;
						else
							CheckBox1.Enabled = true;
					}
					break;
				case ChartType.Line:
					Label7.Visible = true;
					Label16.Visible = true;
					Label26.Visible = true;
					Label27.Visible = true;
					Label31.Visible = true;
					Label32.Visible = true;
					Label5.Visible  = true;
					Label6.Visible  = true;
					TextBox1.Visible = true;
					CheckBox5.Visible = true;
					CheckBox7.Visible = true;
					CheckBox10.Visible = true;
					CheckBox15.Visible = true;
					CheckBox17.Visible = true;
					CheckBox18.Visible = true;
					// The two multi-series Line options, CheckBox15 and CheckBox17, appear only
					// with two or more series.
					if(seriesCount < 2)
					{
						Label31.Visible = false;
						Label32.Visible = false;
						CheckBox15.Visible = false;
						CheckBox17.Visible = false;
					}
					else
					{
						Label31.Visible = true;
						Label32.Visible = true;
						CheckBox15.Visible = true;
						CheckBox17.Visible = true;
					}
					break;
				case ChartType.Pie:
					Label20.Visible = true;
					Label8.Visible = true;
					TextBox2.Visible = true;
					TextBox3.Visible = true;
					break;
				case ChartType.StackBar:
					Label11.Visible = true;
					Label34.Visible = true;
					Label35.Visible = true;
					DropDownList4.Visible = true;
					DropDownList6.Visible = true;
					DropDownList7.Visible = true;
					break;
				case ChartType.StackLine:
					Label21.Visible = true;
					Label11.Visible = true;
					Label34.Visible = true;
					DropDownList2.Visible = true;
					DropDownList4.Visible = true;
					DropDownList6.Visible = true;
					break;
				case ChartType.StackArea:
					Label35.Visible = true;
					Label21.Visible = true;
					Label11.Visible = true;
					Label34.Visible = true;
					DropDownList2.Visible = true;
					DropDownList4.Visible = true;
					DropDownList6.Visible = true;
					DropDownList7.Visible = true;
					break;
				case ChartType.Area:
					// The CheckBox6 option for Area and StackArea100 is offered only in 2D.
					if(!CheckBox3D.Checked)
					{
						Label14.Visible = true;
						CheckBox6.Visible = true;
					}
					Label9.Visible = true;
					DropDownList3.Visible = true;
					break;
				case ChartType.StackArea100:
					if(!CheckBox3D.Checked)
					{
						CheckBox6.Visible = true;
						Label14.Visible = true;
					}
					Label9.Visible = true;
					DropDownList3.Visible = true;
					break;
				case ChartType.Radar:
					Label39.Visible = true;
					TextBox9.Visible = true;
					break;
				case ChartType.Stock:
					Label22.Visible = true;
					TextBox4.Visible = true;
					break;
				case ChartType.VolumeStock:
					Label22.Visible = true;
					TextBox4.Visible = true;
					break;
				case ChartType.CandleStick:
					Label10.Visible = true;
					Label23.Visible = true;
					Label15.Visible = true;
					Label28.Visible = true;
					Label17.Visible = true;
					Label36.Visible = true;
					Label37.Visible = true;
					TextBox5.Visible = true;
					TextBox6.Visible = true;
					TextBox7.Visible = true;
					TextBox8.Visible = true;
					TextBox11.Visible = true;
					CheckBox9.Visible = true;
					CheckBox12.Visible = true;
					break;
				case ChartType.VolumeCandleStick:
					Label23.Visible = true;
					Label36.Visible = true;
					Label37.Visible = true;
					Label15.Visible = true;
					Label28.Visible = true;
					Label17.Visible = true;
					TextBox6.Visible = true;
					TextBox7.Visible = true;
					TextBox8.Visible = true;
					TextBox11.Visible = true;
					CheckBox9.Visible = true;
					CheckBox12.Visible = true;
					break;
				case ChartType.ScatterPlot:
					TextBox10.Visible = true;
					Label2.Visible = true;
					break;
				case ChartType.OHLC:
					Label29.Visible = true;
					CheckBox11.Visible = true;
					// OHLC shows the TextBox9 and DropDownList8 options only in 2D with CheckBox11
					// unchecked.
					if(!CheckBox3D.Checked && !CheckBox11.Checked)
					{
						Label39.Visible = true;
						TextBox9.Visible = true;
						Label38.Visible = true;
						DropDownList8.Visible = true;
					}
					else
					{
						Label39.Visible = false;
						TextBox9.Visible = false;
						Label38.Visible = false;
						DropDownList8.Visible = false;
					}
					break;
				case ChartType.StackPyramid:
					Label38.Visible = true;
					Label39.Visible = true;
					DropDownList8.Visible = true;
					TextBox9.Visible = true;
					// StackPyramid first shows these four controls, then the 3D check settles it:
					// they stay visible only in 2D.
					if(!CheckBox3D.Checked)
					{
						Label39.Visible = true;
						TextBox9.Visible = true;
						Label38.Visible = true;
						DropDownList8.Visible = true;
					}
					else
					{
						Label39.Visible = false;
						TextBox9.Visible = false;
						Label38.Visible = false;
						DropDownList8.Visible = false;
					}
					break;
				case ChartType.Pyramid:
					Label38.Visible = true;
					Label39.Visible = true;
					DropDownList8.Visible = true;
					TextBox9.Visible = true;
					break;
				case ChartType.Doughnut:
					Label30.Visible = true;
					CheckBox13.Visible = true;
					break;
				case ChartType.StackDoughnut:
					Label18.Visible = true;
					Label38.Visible = true;
					Label39.Visible = true;
					DropDownList8.Visible = true;
					TextBox9.Visible = true;
					CheckBox14.Visible = true;
					break;
				case ChartType.Funnel:
					// Funnel shows the same four controls only in 3D, the reverse of StackPyramid.
					if(CheckBox3D.Checked)
					{
						Label38.Visible = true;
						Label39.Visible = true;
						DropDownList8.Visible = true;
						TextBox9.Visible = true;
					}
					break;
			}
		}

		/// <summary>
		/// Applies the visibility rules shared by the series-coloring and Y-axis controls. For Area
		/// and StackArea100 it also clears Checkbox25, which BindData's series loop reads
		/// afterwards, so those types get no value labels from it.
		/// </summary>
		private void ConfigCommonProperties(ChartType chartType)
		{
			bool pieVisible = false;
			bool dataPointPropertyVisible = false;
			// For these six types, the Y-axis, Y-label and border-width controls are hidden.
			if(chartType == ChartType.VolumeCandleStick || 
				chartType == ChartType.Doughnut ||
				chartType == ChartType.StackDoughnut ||
				chartType == ChartType.Funnel ||
				chartType == ChartType.Area ||
				chartType == ChartType.StackArea100)
			{
				pieVisible = true;
			}
			if(chartType == ChartType.Area || chartType == ChartType.StackArea100)
			{
				dataPointPropertyVisible = true;
				Checkbox25.Checked = false;
			}
			// Series coloring is hidden for Area and StackArea100, and BindData checks
			// Label54.Visible before applying a color choice.
			Label54.Visible = ! dataPointPropertyVisible;
			DropDownList10.Visible = ! dataPointPropertyVisible;
			{
				Label48.Visible = !pieVisible;
				CheckBox20.Visible = !pieVisible;
				Label49.Visible = !pieVisible;
				TextBox13.Visible = !pieVisible;
				Label50.Visible = ! pieVisible;
				TextBox14.Visible = ! pieVisible;
				Label42.Visible = ! pieVisible;
				TextBox12.Visible = !pieVisible;
				Label44.Visible = ! pieVisible;
				DropDownList14.Visible = !pieVisible;
				Label51.Visible = ! pieVisible;
				TextBox15.Visible = !pieVisible;
				Label52.Visible = ! pieVisible;
				Dropdownlist23.Visible = !pieVisible;
				Label53.Visible = ! pieVisible;
				TextBox17.Visible = !pieVisible;
			}
			// The manual axis range boxes show while CheckBox20 is unchecked, and only for the
			// types whose axis controls the block above left visible.
			Label49.Visible = !pieVisible && !CheckBox20.Checked;
			Label50.Visible = !pieVisible && !CheckBox20.Checked;
			TextBox13.Visible = !pieVisible && !CheckBox20.Checked;
			TextBox14.Visible = !pieVisible && !CheckBox20.Checked;
			Label42.Visible = !pieVisible && !CheckBox20.Checked;
			TextBox12.Visible = !pieVisible && !CheckBox20.Checked;
		}

		/// <summary>
		/// Converts through ColorConverter, so a known name such as Red works and text it cannot
		/// read throws.
		/// </summary>
		protected System.Drawing.Color ParseColor(string colorText)
		{
			System.Drawing.ColorConverter cc = new System.Drawing.ColorConverter();
			return (System.Drawing.Color)cc.ConvertFromString(colorText);
		}
		#region Web Form Designer generated code
		/// <summary>
		/// The handlers are wired before base.OnInit, so Page_Load is attached in time for the Load
		/// event.
		/// </summary>
		override protected void OnInit(EventArgs e)
		{
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			InitializeComponent();
			base.OnInit(e);
		
		}
		private void InitializeComponent()
		{    
			this.Button1.Click += new System.EventHandler(this.Button1_Click);
			this.Button2.Click += new System.EventHandler(this.Button2_Click);
			this.Load += new System.EventHandler(this.Page_Load);
		}	
		#endregion

		/// <summary>
		/// Only the value "Word" acts, pointing the top window at Word.aspx through script; any
		/// other value does nothing. Session["ChartInsertInto"] must be set, or ToString throws on
		/// null.
		/// </summary>
		private void Button1_Click(object sender, System.EventArgs e)
		{
			switch(Session["ChartInsertInto"].ToString())
			{
				case "Word":
					XLib.WriteJava(ref pg,"top.location='Word.aspx'","Aspose001");
					break;
			}
		}

		private void Button2_Click(object sender, System.EventArgs e)
		{
			// Page_Load has already run for this postback, so Image1.ImageUrl names the image just
			// made. Remove(0,7) drops "./Temp\": "./Temp\x.png" leaves "x.png", and the stored
			// path is this page's folder plus "/Temp/x.png".
			Session["ImageToInsert"]=Server.MapPath(".") +"/Temp/"+Image1.ImageUrl.Remove(0,7);
			switch(Session["ChartInsertInto"].ToString())
			{
				case "Word":
					// Same destination as Button1, but with InsertImage=true added to the address.
					XLib.WriteJava(ref pg,"top.location='Word.aspx?InsertImage=true'","Aspose001");
					break;
			}
		}
	}
}
