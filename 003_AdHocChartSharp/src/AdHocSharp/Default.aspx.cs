namespace AdHocSharp
{
	using System;
	using System.Drawing;
	using System.Web;
	using System.Web.UI;
	using Aspose.ASPXpand;
	using Aspose.AdHoc;

	/// <summary>
	/// Summary description for _Default.
	/// </summary>
	public class _Default : Page
	{
		#region General Procedures
		#region Controls Declaration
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
        protected System.Web.UI.WebControls.Label lblOut2;

		#endregion
			
		/// <summary>
		/// Event handlers, including the one for Load, are attached before base.OnInit raises Init,
		/// so every handler is in place before Page_Load would fire.
		/// </summary>
		protected override void OnInit(System.EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			base.OnInit(e);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    
            cmdOut6.Click += new EventHandler(cmdOut6_Click);
            cmdOut7.Click += new EventHandler(cmdOut7_Click);
            cmdOut5.Click += new EventHandler(cmdOut5_Click);
            cmdOut4.Click += new EventHandler(cmdOut4_Click);
            cmdOut3.Click += new EventHandler(cmdOut3_Click);
            cmdOut2.Click += new EventHandler(cmdOut2_Click);
            cmdOut1.Click += new EventHandler(cmdOut1_Click);          
            cmdShow.Click += new EventHandler(cmdShow_Click);
            cmdOut8.Click += new EventHandler(cmdOut8_Click);
            cmdOut9.Click += new EventHandler(cmdOut9_Click);
            cmdHide.Click += new EventHandler(cmdHide_Click);
            ahMain.Finish += new AdHoc.FinishEventHandler(ahMain_Finish);
            ahMain.PageChanged += new AdHoc.PageChangedEventHandler(ahMain_PageChanged);
            this.Load += new EventHandler(Page_Load);
		}
		#endregion

		#region Events
		private void Page_Load(object sender, System.EventArgs e)
		{
            // A property cannot be passed by ref, so Page is first copied into a local variable.
            System.Web.UI.Page pgMe = Page;
            XLib.NoRightClickSilent(ref pgMe);

            // Put user code to initialize the page here
            if (!IsPostBack)
			{
                // Server.MapPath(".") resolves to this page's folder, so NorthWind.MDB must sit
                // beside Default.aspx. It is a SQLite file, read through the SQLite ODBC driver,
                // which is native code, so the path is joined with "/".
                string sConnectionString = "Driver=SQLite3;Database=" + Server.MapPath(".") + "/NorthWind.MDB";
                System.Data.Odbc.OdbcConnection oConnection = new System.Data.Odbc.OdbcConnection(sConnectionString);
                oConnection.Open();
                System.Data.Odbc.OdbcDataAdapter oAdapter = new System.Data.Odbc.OdbcDataAdapter("SELECT * From Invoices", oConnection);
                System.Data.DataSet oDataSet = new System.Data.DataSet();
                // The DataSet is disconnected, so the connection can close once Fill has copied
                // the rows, or has failed.
                try
                {
                    oAdapter.Fill(oDataSet);
                }
                finally
                {
                    oConnection.Close();
                }

                // Only one SELECT was run, so Tables[0] holds the Invoices rows.
                ahMain.DataSource = oDataSet.Tables[0];
                ahMain.DataBind();
			}
		}

        private void ahMain_Finish()
        {
            // When Using the Aspose.AdHoc with the ASPXpand's Chart control, you can easily
            // give users the power to group their data and explore through it.

            // In this example, we simply setup a Session variabel with our new filtered DataView.
            // We then redirect to the ASPXpand chart so that the Chart can be created for the user.

            System.Data.DataView oDV = ahMain.FilteredDataView;

            // Both keys reference the same DataView object, not two copies.
            Session.Add("dvForGrid", oDV);
            Session["ChartDataSet"] = oDV;

            // Session values must be set first, because Redirect ends processing of this page.
            Response.Redirect("Chart.aspx?refresh=true");
        }

        private void ahMain_PageChanged()
        {
            // The output buttons and label appear only when the builder is on page 3.
            bool bVisible = ahMain.CurrentPage == 3;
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

		private void cmdOut1_Click(object sender, System.EventArgs e)
		{
            // Every output button follows the same order: write MsgDesc and MsgBox first, then
            // open MsgBox.aspx. Session.Add overwrites an existing key, so repeated clicks replace
            // the old text.
            System.Web.UI.Page pgMe = Page;

            Session.Add("MsgDesc", "Select Statement:");
			Session.Add("MsgBox", ahMain.FilteredSelectStatement);
			XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
		}

		private void cmdOut2_Click(object sender, System.EventArgs e)
		{
            System.Web.UI.Page pgMe = Page;
            Session.Add("MsgDesc", "Where Statement:");
			Session.Add("MsgBox", ahMain.FilteredWhereStatement);
            XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
		}


		private void cmdOut3_Click(object sender, System.EventArgs e)
		{
            System.Web.UI.Page pgMe = Page;
            Session.Add("MsgDesc", "Order By Statement:");
			Session.Add("MsgBox", ahMain.FilteredOrderStatement);
            XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
		}

		private void cmdOut4_Click(object sender, System.EventArgs e)
		{
            System.Web.UI.Page pgMe = Page;
            Session.Add("MsgDesc", "Row Filter Statement:");
			Session.Add("MsgBox", ahMain.FilteredDataViewRowFilterStatement);
            XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
		}

		private void cmdOut5_Click(object sender, System.EventArgs e)
		{
            System.Web.UI.Page pgMe = Page;
            Session.Add("MsgDesc", "Full SQL Statement:");
			Session.Add("MsgBox", ahMain.FilteredSQL);
            XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);


		}

		private void cmdOut6_Click(object sender, System.EventArgs e)
		{
            System.Web.UI.Page pgMe = Page;
            Session.Add("MsgDesc", "Human-Readable Where Statement:");
			Session.Add("MsgBox", ahMain.FilteredHumanReadableWhereStatement);
            XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
		}

        private void cmdOut7_Click(object sender, System.EventArgs e)
        {
            // This loads a fixed statement into the builder. The bracketed column names must match
            // columns of the table bound in Page_Load.
            this.ahMain.ParseSQLStatement("SELECT [City], [UnitPrice], [ExtendedPrice], [ShippedDate] FROM [Temp] WHERE (([City] = 'Boise') AND ([Salesperson] = 'Margaret Peacock')) ORDER BY [ShippedDate]");
        }

        private void cmdOut8_Click(object sender, System.EventArgs e)
        {
            // You will need Aspose.Excel to view the output file produced.
            // However, the output code for Excel works great with Aspose.Excel.

            // We open the message window in a new browser window by using
            // the XLib.OpenWindowAdv() function.

            // All of the above is also true for Aspose.Word excpet that you will need
            // Aspose.Word to view the output file.


            System.Web.UI.Page pgMe = Page;
            System.Data.DataTable oDT = ahMain.FilteredDataTable;

            // When there is no filtered table, nothing is stored in session and no window opens.
            if (oDT != null)
            {
                // The table is stored under OutputDataTable before the notice window opens.
                Session.Add("OutputDataTable", oDT);
                Session.Add("MsgDesc", "Very Important:");
                // The \n pairs put blank lines between the sentences of the notice.
                Session.Add("MsgBox", "Aspose.Excel (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc.\n\nAspose.Excel must be purchased seperately!\n\nYour download will begin in 5 seconds...");
                XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
            }
        }

        private void cmdOut9_Click(object sender, System.EventArgs e)
        {
            // You will need Aspose.Word to view the output file produced.
            // However, the output code for Word works great with Aspose.Word.

            // We open the message window in a new browser window by using
            // the XLib.OpenWindowAdv() function.
            // All of the above is also true for Aspose.Excel.

            System.Web.UI.Page pgMe = Page;
            System.Data.DataTable oDT = ahMain.FilteredDataTable;

            if (oDT != null)
            {
                Session.Add("OutputDataTable", oDT);
                Session.Add("MsgDesc", "Very Important:");
                Session.Add("MsgBox", "Aspose.Word (which is used to create this file) is a seperate product and is not included with Aspose.AdHoc.\n\nAspose.Word must be purchased seperately!\n\nYour download will begin in 5 seconds...");
                XLib.OpenWindowAdv(ref pgMe, "MsgBox.aspx", 420, 200, false, XLib.WINDOW_TARGET.New, "oMsgBox", false, false, false, false, false, false, false, false, false);
            }
        }

        private void DropDownList1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
        }
		#endregion

        #region Helper Procedures
        /// <summary>
        /// Every button gets the same 24px height and 160px width.
        /// </summary>
        private void FormatControls()
        {
            System.Web.UI.WebControls.WebControl oObj;

                oObj = cmdShow;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdHide;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut1;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut2;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut3;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut4;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut5;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut6;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut7;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut8;
                FormatForOtherBrowser(ref oObj, 24, 160);
                oObj = cmdOut9;
                FormatForOtherBrowser(ref oObj, 24, 160);
        }

        /// <summary>
        /// Font and size are set both on the control properties and as inline style entries. A
        /// height or width of zero or less leaves that dimension unchanged. For example, nHeight 24
        /// adds "Height: 24px" and sets Height to 24px.
        /// </summary>
        private void FormatForOtherBrowser(ref System.Web.UI.WebControls.WebControl oCtl, int nHeight, int nWidth)
        {
            oCtl.Font.Name = "Tahoma";
            oCtl.Style.Add("FONT", "Tahoma");
            oCtl.Font.Size = new System.Web.UI.WebControls.FontUnit("11px");
            oCtl.Style.Add("FONT-SIZE", "11px");

            if (nHeight > 0)
            {
                oCtl.Style.Add("Height", nHeight.ToString() + "px");
                oCtl.Height = new System.Web.UI.WebControls.Unit(nHeight.ToString() + "px");
            }
            if (nWidth > 0)
            {
                oCtl.Style.Add("Width", nWidth.ToString() + "px");
                oCtl.Width = new System.Web.UI.WebControls.Unit(nWidth.ToString() + "px");
            }
        }
        #endregion
    }
}
