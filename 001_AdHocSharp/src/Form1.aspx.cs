/*
 * Shows a caption and a message taken from the session keys MsgDesc and MsgBox, and on postback
 * turns the table stored under OutputDataTable into an Excel or Word download. The first request
 * fills and styles the controls and makes the button close the window. It closes the page at once
 * if the message is blank, and starts a timer if the caption begins with "Very". A postback picks
 * the export by searching the posted message text for a product name. Page_Disposed removes the
 * two message keys from session.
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

	public class Form1 : System.Web.UI.Page
	{
        protected System.Web.UI.WebControls.Label lblMsg1;
        protected System.Web.UI.WebControls.Button cmdMsg1;
        protected System.Web.UI.WebControls.TextBox txtMsg1;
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
			this.ID = "Form1";
			this.Load += new System.EventHandler(this.Page_Load);
			this.Disposed += new System.EventHandler(this.Page_Disposed);
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			System.Web.UI.Page pgMe;
			pgMe = this.Page;
			if (this.IsPostBack == false)
			{
				System.Web.UI.WebControls.WebControl oBtn;
				oBtn = cmdMsg1;
				Aspose.ASPXpand.XLib.MoveWindow_ParentOnly(ref pgMe, Aspose.ASPXpand.XLib.MOVE_TO.mt_topMiddle);
				lblMsg1.Text = (string) Session["MsgDesc"];
				txtMsg1.Text = (string) Session["MsgBox"];
				this.FormatControls();
				// The button's only client action is self.close(), so clicking it closes the
				// window.
				Aspose.ASPXpand.XLib.AddJavaScriptEvent(ref oBtn, Aspose.ASPXpand.XLib.JAVASCRIPT_EVENT.je_onClick, "self.close();");
				if (txtMsg1.Text.Trim() == "")
				{
					// Drops the caption's last character and lowercases it. For example, "Select
					// Statement:" gives "The select statement is empty."
					Aspose.ASPXpand.XLib.ClosePage(ref pgMe, "The " + lblMsg1.Text.Substring(0, (lblMsg1.Text.Length-1)).ToLower() + " is empty.","");
				}
				else if (lblMsg1.Text.Substring(0, 4) == "Very")
				{
					txtMsg1.ForeColor = Color.Yellow;
					// The 5000 passed to SetTimer matches the five seconds promised in the export
					// message.
					Aspose.ASPXpand.XLib.SetTimer(ref pgMe, 5000);
				}
			}
			else
			{
				// Branches on the posted text box value, not on session, because Page_Disposed has
				// already removed MsgBox by the time of the postback.
				if (txtMsg1.Text.IndexOf("Aspose.Excel") > -1)
					this.ExportToExcel();
				else if (txtMsg1.Text.IndexOf("Aspose.Word") > -1)
					this.ExportToWord();
				else
					Aspose.ASPXpand.XLib.ClosePage(ref pgMe, "","");
			}
		}

		private void ExportToExcel()
		{
			Aspose.Excel.Excel xl;
			Aspose.Excel.Worksheet xlSht;
			DataTable dt;
			System.IO.MemoryStream strm;
			Byte[] bytes;
			xl = new Aspose.Excel.Excel();
			strm = new System.IO.MemoryStream();
			// The table is removed from session right after it is read, so it is used for one
			// download only.
			dt = (System.Data.DataTable) Session["OutputDataTable"];
			Session.Remove("OutputDataTable");
			xl.Worksheets.Add();
			xlSht = xl.Worksheets[0];
			xlSht.Name = "Export from AdHoc";
			// Every column of the table is then auto-fitted by its index, from 0 to
			// Columns.Count-1.
			xlSht.Cells.ImportDataTable(dt, true, 0, 0);	
			dt.Dispose();
			for (int i=0; i<=dt.Columns.Count-1; i++)
				xlSht.AutoFitColumn(i);
			xl.Save(strm, Aspose.Excel.FileFormatType.Excel2000);
			xl = null;
			bytes = strm.ToArray();   
			// Headers and content are cleared first so that no page markup is mixed into the file
			// bytes. content-length is set from the buffered byte array.
			Response.ClearContent();
			Response.ClearHeaders();
			Response.AppendHeader("Content-Disposition", "inline;filename = YourFile.xls");
			Response.ContentType = "application/msexcel";
			Response.AddHeader("content-length", Convert.ToString(bytes.Length));
			Response.BinaryWrite(bytes);
			Response.Flush();
			Response.Close();
			strm.Close();
		}

		private void ExportToWord()
		{
			Aspose.Word.Word wd;
			Aspose.Word.Document doc;
			DataTable dt;
			System.IO.MemoryStream strm;
			Byte[] bytes;
			wd = new Aspose.Word.Word();
			strm = new System.IO.MemoryStream();
			dt = (System.Data.DataTable) Session["OutputDataTable"];
			Session.Remove("OutputDataTable");
			// MergeTemplate.doc is loaded from the application folder through MapPath and filled
			// from the table by mail merge. DeleteFields runs before Save.
			doc = wd.Open(MapPath("MergeTemplate.doc"));
			// Use MailMerge to insert data
            doc.MailMerge.Execute(dt);
            doc.MailMerge.DeleteFields();
            doc.Save(strm, Aspose.Word.SaveFormat.Doc);
			dt.Dispose();
			doc = null;
			wd = null;
			bytes = strm.ToArray();   
			Response.ClearContent();
			Response.ClearHeaders();
			Response.AppendHeader("Content-Disposition", "inline;filename = YourFile.doc");
			Response.ContentType = "application/msword";
			Response.AddHeader("content-length", Convert.ToString(bytes.Length));
			Response.BinaryWrite(bytes);
			Response.Flush();
			Response.Close();
			strm.Close();
		}

		private void Page_Disposed(object sender, System.EventArgs e)
		{
			// Runs as the page is disposed after each request, so the message keys last for a
			// single request of this page.
			Session.Remove("MsgDesc");
			Session.Remove("MsgBox");
		}

		private void FormatControls()
		{
			System.Web.UI.WebControls.WebControl oLabel;
			System.Web.UI.WebControls.WebControl oTextBox;
			System.Web.UI.WebControls.WebControl oButton;
			oLabel = lblMsg1;
			oTextBox = txtMsg1;
			oButton = cmdMsg1;
			this.FormatForOtherBrowser(ref oLabel, 16, 400);
			this.FormatForOtherBrowser(ref oTextBox, 136, 400);
			this.FormatForOtherBrowser(ref oButton, 24, 89);
		}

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
