// Stand-in for the client-script helper library Aspose.ASPXpand: static helpers that put small
// scripts on a page or a control (popup windows, window moves, closing, timed submits).
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Aspose.ASPXpand
{
	public class XLib
	{
		public enum WINDOW_TARGET { w_newWindow, New = w_newWindow }
		public enum MOVE_TO { mt_topMiddle, CENTER_WINDOW }
		public enum JAVASCRIPT_EVENT { je_onClick, ONCLICK = je_onClick }

		/// <summary>Blocks the browser's context menu without telling the user.</summary>
		public static void NoRightClickSilent(ref Page page)
		{
			WriteJava(ref page, "document.oncontextmenu=function(){return false;};", "XLibNoRightClick");
		}

		/// <summary>Opens url in a popup window of the given size and name.</summary>
		public static void OpenWindowAdv(ref Page page, string url, int width, int height, bool resizable = false,
			WINDOW_TARGET target = WINDOW_TARGET.w_newWindow, string name = "", bool scrollbars = false, bool toolbar = false,
			bool menubar = false, bool location = false, bool status = false, bool directories = false,
			bool copyHistory = false, bool fullscreen = false, bool replace = false)
		{
			string features = "width=" + width + ",height=" + height + ",resizable=" + YesNo(resizable)
				+ ",scrollbars=" + YesNo(scrollbars) + ",toolbar=" + YesNo(toolbar) + ",menubar=" + YesNo(menubar)
				+ ",location=" + YesNo(location) + ",status=" + YesNo(status) + ",directories=" + YesNo(directories)
				+ ",copyhistory=" + YesNo(copyHistory) + ",fullscreen=" + YesNo(fullscreen);
			WriteJava(ref page, "window.open(" + Quote(url) + "," + Quote(name) + "," + Quote(features) + "," + (replace ? "true" : "false") + ");", "XLibOpenWindow");
		}

		/// <summary>Moves the browser window (not its frames) to a place on the screen.</summary>
		public static void MoveWindow_ParentOnly(ref Page page, MOVE_TO place)
		{
			string y = place == MOVE_TO.mt_topMiddle ? "0" : "(screen.availHeight-window.outerHeight)/2";
			WriteJava(ref page, "if(window==top){window.moveTo((screen.availWidth-window.outerWidth)/2," + y + ");}", "XLibMoveWindow");
		}

		/// <summary>Runs script when the event happens on the control.</summary>
		public static void AddJavaScriptEvent(ref WebControl control, JAVASCRIPT_EVENT javaScriptEvent, string script)
		{
			control.Attributes.Add("onclick", script);
		}

		/// <summary>Closes the window, after showing message where one is given and running script.</summary>
		public static void ClosePage(ref Page page, string message = "", string script = "")
		{
			string alert = message == "" ? "" : "alert(" + Quote(message) + ");";
			WriteJava(ref page, alert + script + "self.close();", "XLibClosePage");
		}

		/// <summary>Submits the page's form after milliseconds.</summary>
		public static void SetTimer(ref Page page, int milliseconds)
		{
			WriteJava(ref page, "setTimeout(function(){document.forms[0].submit();}," + milliseconds + ");", "XLibTimer");
		}

		/// <summary>Runs script once the page has loaded; key names it, so it is written once.</summary>
		public static void WriteJava(ref Page page, string script, string key)
		{
			page.ClientScript.RegisterStartupScript(typeof(XLib), key, script, true);
		}

		private static string YesNo(bool value)
		{
			return value ? "yes" : "no";
		}

		private static string Quote(string text)
		{
			return HttpUtility.JavaScriptStringEncode(text, true);
		}
	}
}
