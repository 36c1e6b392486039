namespace AdHocSharp
{
	using System;

	/// <summary>
	/// Page on which a chart is made for inserting: it holds Chart.aspx in a frame and records in
	/// Session["ChartInsertInto"] where the chart page's buttons send the chart.
	/// </summary>
	public class InsertChart : System.Web.UI.Page
	{
		protected override void OnInit(EventArgs e)
		{
			InitializeComponent();
			base.OnInit(e);
		}

		private void InitializeComponent()
		{
			this.Load += new System.EventHandler(this.Page_Load);
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			// Word is the one target that the chart page knows.
			Session["ChartInsertInto"] = "Word";
		}
	}
}
