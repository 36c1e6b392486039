namespace AdHocSharp
{
	using System;

	/// <summary>
	/// Page that the chart page sends the top window to. With InsertImage=true it answers a Word
	/// document holding the chart picture named by Session["ImageToInsert"]; otherwise it shows its
	/// own text, which says that no chart was inserted.
	/// </summary>
	public class Word : System.Web.UI.Page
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
			if (Request["InsertImage"] == "true")
				this.ExportToWord();
		}

		private void ExportToWord()
		{
			Aspose.Word.Document doc;
			System.IO.MemoryStream strm;
			Byte[] bytes;
			strm = new System.IO.MemoryStream();
			doc = new Aspose.Word.Document();
			doc.InsertImage((string) Session["ImageToInsert"]);
			doc.Save(strm, Aspose.Word.SaveFormat.Doc);
			doc = null;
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
	}
}
