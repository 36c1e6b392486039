/*
 * Hosts an Aspose.AdHoc control (ahMain) bound to demo data, with buttons that show the SQL pieces
 * it builds or export its filtered rows. Page_Load binds and sets up the fields once, on the first
 * request. The Finish event hands the filtered view to Output.aspx through session. PageChanged
 * shows the output buttons only when the control is on page 3. Each output button stores a caption
 * under the session key MsgDesc and a body under MsgBox before opening MsgBox.aspx in a popup, so
 * both keys must be set before that window loads. The export buttons also store the filtered table
 * under OutputDataTable.
 */
namespace AdHocSharp
{
	using System;
	using System.ComponentModel;
	using System.Data;
	using System.Drawing;
	using System.Web;
	using System.Web.SessionState;
	using System.Web.UI;
	using System.Web.UI.WebControls;
    using System.Web.UI.HtmlControls;

	public class _Default : System.Web.UI.Page
	{
        protected System.Web.UI.WebControls.Button cmdHide;
        protected System.Web.UI.WebControls.Button cmdShow;
        protected System.Web.UI.WebControls.Button cmdOut1;
        protected System.Web.UI.WebControls.Button cmdOut2;
        protected System.Web.UI.WebControls.Button cmdOut3;
        protected System.Web.UI.WebControls.Button cmdOut4;
        protected System.Web.UI.WebControls.Button cmdOut5;
        protected System.Web.UI.WebControls.Button cmdOut7;
        protected System.Web.UI.WebControls.Button cmdOut6;
        protected Aspose.AdHoc.AdHoc ahMain;
        protected System.Web.UI.WebControls.Panel pnlHolder;
        protected System.Web.UI.HtmlControls.HtmlForm Form1;
        protected System.Web.UI.WebControls.Button cmdOut9;
        protected System.Web.UI.WebControls.Button cmdOut8;
        protected System.Web.UI.WebControls.HyperLink hlDownload;
        protected System.Web.UI.WebControls.Label lblOut2;

		protected override void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		///		Required method for Designer support - do not modify
		///		the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
			this.cmdOut6.Click += new System.EventHandler(this.cmdOut6_Click);
			this.cmdOut7.Click += new System.EventHandler(this.cmdOut7_Click);
			this.cmdOut5.Click += new System.EventHandler(this.cmdOut5_Click);
			this.cmdOut4.Click += new System.EventHandler(this.cmdOut4_Click);
			this.cmdOut3.Click += new System.EventHandler(this.cmdOut3_Click);
			this.cmdOut2.Click += new System.EventHandler(this.cmdOut2_Click);
			this.cmdOut1.Click += new System.EventHandler(this.cmdOut1_Click);
			this.cmdShow.Click += new System.EventHandler(this.cmdShow_Click);
			this.cmdOut8.Click += new System.EventHandler(this.cmdOut8_Click);
			this.cmdOut9.Click += new System.EventHandler(this.cmdOut9_Click);
			this.cmdHide.Click += new System.EventHandler(this.cmdHide_Click);
			this.ahMain.Finish += new Aspose.AdHoc.AdHoc.FinishEventHandler(this.ahMain_Finish);
			this.ahMain.PageChanged += new Aspose.AdHoc.AdHoc.PageChangedEventHandler(this.ahMain_PageChanged);
			this.Load += new System.EventHandler(this.Page_Load);
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			
			System.Web.UI.Page pg;
			pg = this.Page;
			// XLib takes the page by ref, so it is first copied into the local pg; a property such
			// as this.Page cannot be passed by ref.
			Aspose.ASPXpand.XLib.NoRightClickSilent(ref pg);
			// Postbacks skip this block, so the demo table is bound and the field settings are
			// applied only on the first request.
			if (this.IsPostBack == false)
			{
				Aspose.DemoData.DD dd = new Aspose.DemoData.DD();
				DataTable dt = dd.LoadDataTable();
				ahMain.DataSource = dt;
				ahMain.DataBind();
				// The ordinals put the columns in the order FName 0, LName 1, Sex 2, dtPurchase 3,
				// PurchaseAmt 4. dtFirstPurchase gets a display name but no ordinal.
				ahMain.SetFieldDisplayName("FName","First Name");
				ahMain.SetFieldOrdinal("FName",0);
				ahMain.SetFieldDisplayName("LName","Last Name");
				ahMain.SetFieldOrdinal("LName",1);
				ahMain.SetFieldDisplayName("Sex","Gender");
				ahMain.SetFieldOrdinal("Sex",2);
				ahMain.SetFieldDisplayName("dtPurchase","Purchase Date");
				ahMain.SetFieldOrdinal("dtPurchase",3);
				ahMain.SetFieldDisplayName("PurchaseAmt","Purchase Amount");
				ahMain.SetFieldOrdinal("PurchaseAmt",4);
				ahMain.SetFieldDisplayName("Sex","Gender");
				ahMain.SetFieldOrdinal("Sex",2);
				ahMain.SetFieldDisplayName("dtFirstPurchase","First Purchase Date");
				// Called after every SetField call so that the display names and ordinals set
				// above are applied together.
				ahMain.UpdateFieldChanges();
				dt.Dispose();
			}
		}

		/// <summary>
		/// Session.Add comes before Response.Redirect because Redirect ends the current response.
		/// Output.aspx reads the view under the key dvForGrid.
		/// </summary>
		private void ahMain_Finish()
		{
			DataView dv;
			dv = ahMain.FilteredDataView;
			Session.Add("dvForGrid",dv);
			Response.Redirect("Output.aspx");
		}

		private void ahMain_PageChanged()
		{
			bool bVisible;
			// The output buttons and lblOut2 show only on page 3. For example, CurrentPage 2 hides
			// them all. cmdOut7, cmdShow and cmdHide are not changed here.
			bVisible = (ahMain.CurrentPage == 3);
			cmdOut1.Visible = bVisible;
			cmdOut2.Visible = bVisible;
			cmdOut3.Visible = bVisible;
			cmdOut4.Visible = bVisible;
			cmdOut5.Visible = bVisible;
			cmdOut6.Visible = bVisible;
			cmdOut8.Visible = bVisible;
			cmdOut9.Visible = bVisible;
			lblOut2.Visible = bVisible;
		}

		private void cmdShow_Click(object sender, System.EventArgs e)
		{
			ahMain.ShowSQLWindow = true;
		}

		private void cmdHide_Click(object sender, System.EventArgs e)
		{
			ahMain.ShowSQLWindow = false;
		}

		/// <summary>
		/// cmdOut1 to cmdOut6 share one pattern: a caption goes under MsgDesc and a statement from
		/// ahMain goes under MsgBox. Both are written before OpenWindowAdv opens MsgBox.aspx at 420
		/// by 200 in the window named "oMsgBox". Session.Add replaces any value already under a
		/// key, so each click overwrites the previous message.
		/// </summary>
		private void cmdOut1_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Select Statement:");
			Session.Add("MsgBox",ahMain.FilteredSelectStatement);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut2_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Where Statement:");
			Session.Add("MsgBox",ahMain.FilteredWhereStatement);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut3_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Order By Statement:");
			Session.Add("MsgBox",ahMain.FilteredOrderStatement);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut4_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Row Filter Statement:");
			Session.Add("MsgBox",ahMain.FilteredDataViewRowFilterStatement);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut5_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Full SQL Statement:");
			Session.Add("MsgBox",ahMain.FilteredSQL);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut6_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			Session.Add("MsgDesc","Human-Readable Where Statement:");
			Session.Add("MsgBox",ahMain.FilteredHumanReadableWhereStatement);
			Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
		}

		private void cmdOut7_Click(object sender, System.EventArgs e)
		{
			// Loads a fixed statement into ahMain instead of building one from the user's choices.
			// No popup is opened.
			ahMain.ParseSQLStatement("SELECT [LName], [FName], [Sex], [PurchaseAmt] FROM [Temp] WHERE (([Sex] = 'Female') AND ([PurchaseAmt] > 300)) ORDER BY [LName], [FName]");
		}

		/// <summary>
		/// The export runs only when FilteredDataTable is not null. Form1 depends on this message's
		/// wording: a caption starting with "Very" starts its timer, and the text "Aspose.Excel"
		/// picks the Excel export on postback.
		/// </summary>
		private void cmdOut8_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			DataTable dt;
			pgMe = this.Page;
			dt = ahMain.FilteredDataTable;
			if (dt != null)
			{
				Session.Add("OutputDataTable",dt);
				Session.Add("MsgDesc","Very Important:");
				Session.Add("MsgBox","Aspose.Excel (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc.\n\nAspose.Excel must be purchased seperately!\n\nYour download will begin in 5 seconds...");
				Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
			}
		}

		private void cmdOut9_Click(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			DataTable dt;
			pgMe = this.Page;
			dt = ahMain.FilteredDataTable;
			if (dt != null)
			{
				// Same steps as cmdOut8, except that the text "Aspose.Word" in the message makes
				// Form1 produce a Word document instead.
				Session.Add("OutputDataTable",dt);
				Session.Add("MsgDesc","Very Important:");
				Session.Add("MsgBox","Aspose.Word (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc.\n\nAspose.Word must be purchased seperately!\n\nYour download will begin in 5 seconds...");
				Aspose.ASPXpand.XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx",420,200,false,Aspose.ASPXpand.XLib.WINDOW_TARGET.w_newWindow,"oMsgBox",false,false,false,false,false,false,false,false,false);
			}
		}

		/// <summary>
		/// Applies Tahoma at 11px and a 24 by 160 pixel size to the eleven buttons. Each button is
		/// first copied into a WebControl local because a ref argument must be a variable of
		/// exactly the parameter's type.
		/// </summary>
		private void FormatControls()
		{
			System.Web.UI.WebControls.WebControl oBtn1;
			System.Web.UI.WebControls.WebControl oBtn2;
			System.Web.UI.WebControls.WebControl oBtn3;
			System.Web.UI.WebControls.WebControl oBtn4;
			System.Web.UI.WebControls.WebControl oBtn5;
			System.Web.UI.WebControls.WebControl oBtn6;
			System.Web.UI.WebControls.WebControl oBtn7;
			System.Web.UI.WebControls.WebControl oBtn8;
			System.Web.UI.WebControls.WebControl oBtn9;
			System.Web.UI.WebControls.WebControl oBtn10;
			System.Web.UI.WebControls.WebControl oBtn11;
			oBtn1 = cmdShow;
			oBtn2 = cmdHide;
			oBtn3 = cmdOut1;
			oBtn4 = cmdOut2;
			oBtn5 = cmdOut3;
			oBtn6 = cmdOut4;
			oBtn7 = cmdOut5;
			oBtn8 = cmdOut6;
			oBtn9 = cmdOut7;
			oBtn10 = cmdOut8;
			oBtn11 = cmdOut9;
			this.FormatForOtherBrowser(ref oBtn1, 24, 160);
			this.FormatForOtherBrowser(ref oBtn2, 24, 160);
			this.FormatForOtherBrowser(ref oBtn3, 24, 160);
			this.FormatForOtherBrowser(ref oBtn4, 24, 160);
			this.FormatForOtherBrowser(ref oBtn5, 24, 160);
			this.FormatForOtherBrowser(ref oBtn6, 24, 160);
			this.FormatForOtherBrowser(ref oBtn7, 24, 160);
			this.FormatForOtherBrowser(ref oBtn8, 24, 160);
			this.FormatForOtherBrowser(ref oBtn9, 24, 160);
			this.FormatForOtherBrowser(ref oBtn10, 24, 160);
			this.FormatForOtherBrowser(ref oBtn11, 24, 160);
		}

		/// <summary>
		/// Sets each value twice, once as a server property and once as an inline style entry. A
		/// height or width of zero or less leaves that dimension alone. For example, 24 and 160 set
		/// a height of "24px" and a width of "160px".
		/// </summary>
		private void FormatForOtherBrowser(ref System.Web.UI.WebControls.WebControl oCtl, int nHeight, int nWidth)
		{
			oCtl.Font.Name = "Tahoma";
			oCtl.Style.Add("FONT","Tahoma");
			oCtl.Font.Size = new FontUnit("11px");
			oCtl.Style.Add("FONT-SIZE","11px");
			if (nHeight > 0)
			{
				oCtl.Style.Add("Height",Convert.ToString(nHeight)+"px");
				oCtl.Height = new Unit(Convert.ToString(nHeight)+"px");
			}
			if (nWidth > 0)
			{
				oCtl.Style.Add("Width",Convert.ToString(nWidth)+"px");
				oCtl.Width = new Unit(Convert.ToString(nWidth)+"px");
			}
		}
	}
}
