// Stand-in for the query-builder server control Aspose.AdHoc.AdHoc: a three-page wizard (fields,
// conditions, sort order) over a bound DataTable, which writes the query it builds as SQL, as a
// DataView row filter and in words, and filters the table by it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Aspose.AdHoc
{
	public class AdHoc : WebControl, IPostBackDataHandler
	{
		public delegate void FinishEventHandler();
		public delegate void PageChangedEventHandler();
		public delegate void ValueRequestEventHandler(string Field, string SQL);
		public event FinishEventHandler Finish;
		public event PageChangedEventHandler PageChanged;
		public event ValueRequestEventHandler ValueRequest;

		private const string BackText = "< Back", NextText = "Next >", FinishText = "Finish";
		private const string AddConditionText = "Add Condition", ClearConditionsText = "Clear Conditions";
		private const string AddSortText = "Add Sort", ClearSortText = "Clear Sort";
		private static readonly string[] Operators = { "=", "<>", "<", ">", "<=", ">=", "LIKE" };
		private static readonly string[] OperatorWords = { "is equal to", "is not equal to", "is less than",
			"is greater than", "is less than or equal to", "is greater than or equal to", "is like" };

		private readonly Hashtable stagedNames = new Hashtable();
		private readonly Hashtable stagedOrdinals = new Hashtable();
		private NameValueCollection posted;
		private string message = "";

		public object DataSource { get; set; }

		// The bound table lives in the session; the query itself in view state.
		private DataTable Table
		{
			get { return Page.Session["Aspose.AdHoc:" + Page.AppRelativeVirtualPath + ":" + UniqueID] as DataTable; }
			set { Page.Session["Aspose.AdHoc:" + Page.AppRelativeVirtualPath + ":" + UniqueID] = value; }
		}

		private object State(string key, object empty)
		{
			if (ViewState[key] == null)
				ViewState[key] = empty;
			return ViewState[key];
		}

		private ArrayList Fields { get { return (ArrayList) State("Fields", new ArrayList()); } }
		private Hashtable Names { get { return (Hashtable) State("Names", new Hashtable()); } }
		private ArrayList Chosen { get { return (ArrayList) State("Chosen", new ArrayList()); } }
		private ArrayList Conditions { get { return (ArrayList) State("Conditions", new ArrayList()); } }
		private ArrayList Sorts { get { return (ArrayList) State("Sorts", new ArrayList()); } }
		private ArrayList Values { get { return (ArrayList) State("Values", new ArrayList()); } }

		public int CurrentPage
		{
			get { return (int) State("CurrentPage", 1); }
			set { ViewState["CurrentPage"] = value; }
		}

		public string TableName
		{
			get { return (string) State("TableName", "Temp"); }
			set { ViewState["TableName"] = value; }
		}

		public bool ShowSQLWindow
		{
			get { return (bool) State("ShowSQLWindow", false); }
			set { ViewState["ShowSQLWindow"] = value; }
		}

		public bool DisconnectedData
		{
			get { return (bool) State("DisconnectedData", false); }
			set { ViewState["DisconnectedData"] = value; }
		}

		public override void DataBind()
		{
			DataTable dt = ((DataTable) DataSource).Copy();
			Table = dt;
			ArrayList fields = new ArrayList();
			foreach (DataColumn dc in dt.Columns)
				fields.Add(dc.ColumnName);
			ViewState["Fields"] = fields;
			foreach (string key in new[] { "Names", "Chosen", "Conditions", "Sorts", "Values", "ValuesField", "ConditionField" })
				ViewState.Remove(key);
			CurrentPage = 1;
		}

		public void SetFieldDisplayName(string field, string name)
		{
			stagedNames[field] = name;
		}

		public void SetFieldOrdinal(string field, int ordinal)
		{
			stagedOrdinals[field] = ordinal;
		}

		/// <summary>Applies the staged names and ordinals: fields with an ordinal first, in that order.</summary>
		public void UpdateFieldChanges()
		{
			foreach (DictionaryEntry entry in stagedNames)
				Names[entry.Key] = entry.Value;
			List<string> ordered = new List<string>();
			foreach (string field in stagedOrdinals.Keys)
				ordered.Add(field);
			ordered.Sort((a, b) => ((int) stagedOrdinals[a]).CompareTo((int) stagedOrdinals[b]));
			foreach (string field in Fields)
				if (!stagedOrdinals.ContainsKey(field))
					ordered.Add(field);
			ViewState["Fields"] = new ArrayList(ordered);
			stagedNames.Clear();
			stagedOrdinals.Clear();
		}

		private string DisplayName(string field)
		{
			return (string) Names[field] ?? field;
		}

		private static string Bracket(string field)
		{
			return "[" + field + "]";
		}

		// ---- Statements ----

		public string FilteredSelectStatement
		{
			get
			{
				ArrayList list = new ArrayList();
				foreach (string field in Chosen)
					list.Add(Bracket(field));
				string fields = list.Count == 0 ? "*" : string.Join(", ", (string[]) list.ToArray(typeof(string)));
				return "SELECT " + fields + " FROM " + Bracket(TableName);
			}
		}

		public string FilteredWhereStatement
		{
			get
			{
				string filter = Filter(false);
				return filter == "" ? "" : "WHERE " + filter;
			}
		}

		public string FilteredDataViewRowFilterStatement
		{
			get { return Filter(true); }
		}

		public string FilteredOrderStatement
		{
			get
			{
				string sort = SortText();
				return sort == "" ? "" : "ORDER BY " + sort;
			}
		}

		public string FilteredSQL
		{
			get
			{
				string sql = FilteredSelectStatement;
				foreach (string part in new[] { FilteredWhereStatement, FilteredOrderStatement })
					if (part != "")
						sql += " " + part;
				return sql;
			}
		}

		public string FilteredHumanReadableWhereStatement
		{
			get
			{
				StringBuilder sb = new StringBuilder();
				foreach (string[] c in Conditions)
				{
					if (sb.Length > 0)
						sb.Append(" " + c[0].ToLower() + " ");
					string value = IsText(c[1]) || IsDate(c[1]) ? "'" + c[3] + "'" : c[3];
					sb.Append(DisplayName(c[1]) + " " + OperatorWords[Array.IndexOf(Operators, c[2])] + " " + value);
				}
				return sb.ToString();
			}
		}

		/// <summary>The conditions in SQL (rowFilter false) or in DataView.RowFilter syntax.</summary>
		private string Filter(bool rowFilter)
		{
			if (Conditions.Count == 0)
				return "";
			StringBuilder sb = new StringBuilder("(");
			foreach (string[] c in Conditions)
			{
				if (sb.Length > 1)
					sb.Append(" " + c[0] + " ");
				sb.Append("(" + Bracket(c[1]) + " " + c[2] + " " + Literal(c[1], c[3], rowFilter) + ")");
			}
			return sb.Append(")").ToString();
		}

		private string Literal(string field, string value, bool rowFilter)
		{
			if (IsDate(field))
				return rowFilter ? "#" + DateTime.Parse(value, CultureInfo.InvariantCulture).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) + "#" : "'" + value + "'";
			if (IsText(field))
				return "'" + value.Replace("'", "''") + "'";
			return value;
		}

		private string SortText()
		{
			ArrayList list = new ArrayList();
			foreach (string[] s in Sorts)
				list.Add(Bracket(s[0]) + (s[1] == "DESC" ? " DESC" : ""));
			return string.Join(", ", (string[]) list.ToArray(typeof(string)));
		}

		public DataTable FilteredDataTable
		{
			get
			{
				if (Table == null)
					return null;
				DataView view = new DataView(Table, Filter(true), SortText(), DataViewRowState.CurrentRows);
				ArrayList columns = Chosen.Count > 0 ? Chosen : Fields;
				DataTable dt = view.ToTable(false, (string[]) columns.ToArray(typeof(string)));
				dt.TableName = TableName;
				return dt;
			}
		}

		public DataView FilteredDataView
		{
			get
			{
				DataTable dt = FilteredDataTable;
				return dt == null ? null : new DataView(dt);
			}
		}

		// ---- Field types and values ----

		private Type FieldType(string field)
		{
			return Table.Columns[field].DataType;
		}

		private bool IsText(string field)
		{
			return FieldType(field) == typeof(string);
		}

		private bool IsDate(string field)
		{
			return FieldType(field) == typeof(DateTime);
		}

		/// <summary>Puts value in the form the statements use; false when it does not fit the field.</summary>
		private bool Normalize(string field, string op, ref string value)
		{
			if (op == "LIKE" || IsText(field))
				return IsText(field);
			if (IsDate(field))
			{
				DateTime date;
				if (!DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
					return false;
				value = Text(date);
				return true;
			}
			decimal number;
			if (!decimal.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out number))
				return false;
			value = number.ToString(CultureInfo.InvariantCulture);
			return true;
		}

		private static string Text(object value)
		{
			if (value is DateTime)
			{
				DateTime date = (DateTime) value;
				return date.ToString(date.TimeOfDay == TimeSpan.Zero ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
			}
			IFormattable formattable = value as IFormattable;
			return formattable != null ? formattable.ToString(null, CultureInfo.InvariantCulture) : value.ToString();
		}

		/// <summary>Fills the value list for a condition on field, from the table or through ValueRequest.</summary>
		private void RequestValues(string field)
		{
			ViewState["ValuesField"] = field;
			if (DisconnectedData)
			{
				Values.Clear();
				if (ValueRequest != null)
					ValueRequest(field, "SELECT DISTINCT " + Bracket(field) + " FROM " + Bracket(TableName) + " ORDER BY " + Bracket(field));
				return;
			}
			DataTable distinct = new DataView(Table, "", Bracket(field), DataViewRowState.CurrentRows).ToTable(true, field);
			ArrayList values = new ArrayList();
			foreach (DataRow row in distinct.Rows)
				if (row[0] != DBNull.Value)
					values.Add(Text(row[0]));
			ViewState["Values"] = values;
		}

		/// <summary>Takes the values of a condition's field from the first column of reader, and closes it.</summary>
		public void LoadExtValues(IDataReader reader)
		{
			ArrayList values = new ArrayList();
			while (reader.Read())
				if (!reader.IsDBNull(0))
					values.Add(Text(reader.GetValue(0)));
			reader.Close();
			ViewState["Values"] = values;
		}

		// ---- Reading a statement ----

		/// <summary>Reads a statement of the form this control writes into fields, conditions and sort order.</summary>
		public void ParseSQLStatement(string sql)
		{
			Match m = Regex.Match(sql, @"^\s*SELECT\s+(?<select>.*?)\s+FROM\s+\S+(?:\s+WHERE\s+(?<where>.*?))?(?:\s+ORDER\s+BY\s+(?<order>.*?))?\s*$",
				RegexOptions.IgnoreCase | RegexOptions.Singleline);
			if (!m.Success)
			{
				message = "The statement could not be read.";
				return;
			}
			ArrayList chosen = new ArrayList(), conditions = new ArrayList(), sorts = new ArrayList();
			foreach (Match f in Regex.Matches(m.Groups["select"].Value, @"\[([^\]]+)\]"))
				chosen.Add(f.Groups[1].Value);
			string join = "AND";
			foreach (Match c in Regex.Matches(m.Groups["where"].Value,
				@"\b(?<join>AND|OR)\b|\[(?<field>[^\]]+)\]\s*(?<op><>|<=|>=|=|<|>|\bLIKE\b)\s*(?:'(?<text>(?:[^']|'')*)'|#(?<text>[^#]*)#|(?<text>[^\s\)]+))",
				RegexOptions.IgnoreCase))
			{
				if (c.Groups["join"].Success)
					join = c.Groups["join"].Value.ToUpper();
				else
				{
					conditions.Add(new[] { join, c.Groups["field"].Value, c.Groups["op"].Value.ToUpper(), c.Groups["text"].Value.Replace("''", "'") });
					join = "AND";
				}
			}
			foreach (Match s in Regex.Matches(m.Groups["order"].Value, @"\[(?<field>[^\]]+)\](?:\s+(?<dir>ASC|DESC))?", RegexOptions.IgnoreCase))
				sorts.Add(new[] { s.Groups["field"].Value, s.Groups["dir"].Value.ToUpper() == "DESC" ? "DESC" : "ASC" });

			ArrayList named = new ArrayList(chosen);
			foreach (string[] c in conditions)
				named.Add(c[1]);
			foreach (string[] s in sorts)
				named.Add(s[0]);
			foreach (string field in named)
				if (!Table.Columns.Contains(field))
				{
					message = "The statement names a field that the table lacks: " + Bracket(field) + ".";
					return;
				}
			foreach (string[] c in conditions)
				if (!Normalize(c[1], c[2], ref c[3]))
				{
					message = "'" + c[3] + "' is not a valid value for " + DisplayName(c[1]) + ".";
					return;
				}
			ViewState["Chosen"] = chosen;
			ViewState["Conditions"] = conditions;
			ViewState["Sorts"] = sorts;
		}

		// ---- Postbacks ----

		protected override void OnInit(EventArgs e)
		{
			base.OnInit(e);
			Page.RegisterRequiresPostBack(this);
		}

		public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
		{
			posted = postCollection;
			return true;
		}

		public void RaisePostDataChangedEvent()
		{
			if (Table == null)
				return;
			if (CurrentPage == 1)
			{
				// The fields still checked keep their order; those newly checked follow.
				ArrayList checkedFields = new ArrayList(posted.GetValues(UniqueID + "$fields") ?? new string[0]);
				ArrayList chosen = new ArrayList();
				foreach (string field in Chosen)
					if (checkedFields.Contains(field))
						chosen.Add(field);
				foreach (string field in checkedFields)
					if (!chosen.Contains(field))
						chosen.Add(field);
				ViewState["Chosen"] = chosen;
			}
			string conditionField = posted[UniqueID + "$field"];
			if (CurrentPage == 2 && conditionField != null && Fields.Contains(conditionField))
			{
				ViewState["ConditionField"] = conditionField;
				if (conditionField != (string) ViewState["ValuesField"])
					RequestValues(conditionField);
			}
			switch (posted[UniqueID])
			{
				case BackText:
				case NextText:
					CurrentPage = Math.Max(1, Math.Min(3, CurrentPage + (posted[UniqueID] == NextText ? 1 : -1)));
					if (CurrentPage == 2 && ViewState["ValuesField"] == null)
						RequestValues((string) ViewState["ConditionField"] ?? (string) Fields[0]);
					if (PageChanged != null)
						PageChanged();
					break;
				case FinishText:
					if (Finish != null)
						Finish();
					break;
				case AddConditionText:
					string op = posted[UniqueID + "$operator"];
					string value = (posted[UniqueID + "$value"] ?? "").Trim();
					if (Array.IndexOf(Operators, op) < 0 || conditionField == null || !Fields.Contains(conditionField))
						break;
					if (Normalize(conditionField, op, ref value))
						Conditions.Add(new[] { posted[UniqueID + "$join"] == "OR" ? "OR" : "AND", conditionField, op, value });
					else
						message = "'" + value + "' is not a valid value for " + DisplayName(conditionField) + ".";
					break;
				case ClearConditionsText:
					Conditions.Clear();
					break;
				case AddSortText:
					string sortField = posted[UniqueID + "$sortfield"];
					if (sortField != null && Fields.Contains(sortField))
						Sorts.Add(new[] { sortField, posted[UniqueID + "$direction"] == "DESC" ? "DESC" : "ASC" });
					break;
				case ClearSortText:
					Sorts.Clear();
					break;
			}
		}

		// ---- Rendering ----

		protected override HtmlTextWriterTag TagKey
		{
			get { return HtmlTextWriterTag.Div; }
		}

		protected override void RenderContents(HtmlTextWriter w)
		{
			string[] titles = { "Choose the fields to return", "Add conditions", "Choose the sort order" };
			w.Write("<b>Step " + CurrentPage + " of 3: " + titles[CurrentPage - 1] + "</b><br/>");
			if (Table != null)
			{
				if (CurrentPage == 1)
					foreach (string field in Fields)
						w.Write("<label><input type=\"checkbox\" name=\"" + UniqueID + "$fields\" value=\"" + Encode(field) + "\""
							+ (Chosen.Contains(field) ? " checked=\"checked\"" : "") + " />" + Encode(DisplayName(field)) + "</label><br/>");
				else if (CurrentPage == 2)
				{
					w.Write(Select("join", new[] { "AND", "OR" }, new[] { "AND", "OR" }, null, ""));
					w.Write(Select("field", (string[]) Fields.ToArray(typeof(string)), DisplayNames(), (string) ViewState["ConditionField"], "this.form.submit();"));
					w.Write(Select("operator", Operators, Operators, null, ""));
					w.Write("<input type=\"text\" name=\"" + UniqueID + "$value\" id=\"" + ClientID + "_value\" /> ");
					ArrayList picks = new ArrayList(Values);
					picks.Insert(0, "");
					string[] values = (string[]) picks.ToArray(typeof(string));
					w.Write(Select("pick", values, values, null, "document.getElementById('" + ClientID + "_value').value=this.value;"));
					w.Write(Button(AddConditionText) + Button(ClearConditionsText));
					w.Write("<div>Conditions: " + Encode(FilteredHumanReadableWhereStatement) + "</div>");
				}
				else
				{
					w.Write(Select("sortfield", (string[]) Fields.ToArray(typeof(string)), DisplayNames(), null, ""));
					w.Write(Select("direction", new[] { "ASC", "DESC" }, new[] { "Ascending", "Descending" }, null, ""));
					w.Write(Button(AddSortText) + Button(ClearSortText));
					w.Write("<div>Sort: " + Encode(FilteredOrderStatement) + "</div>");
				}
			}
			w.Write("<div>" + Button(BackText) + Button(NextText) + Button(FinishText) + "</div>");
			if (message != "")
				w.Write("<div id=\"" + ClientID + "_message\" style=\"color:red\">" + Encode(message) + "</div>");
			if (ShowSQLWindow)
				w.Write("<textarea id=\"" + ClientID + "_sql\" readonly=\"readonly\" rows=\"4\" cols=\"80\">" + Encode(FilteredSQL) + "</textarea>");
		}

		private string[] DisplayNames()
		{
			ArrayList names = new ArrayList();
			foreach (string field in Fields)
				names.Add(DisplayName(field));
			return (string[]) names.ToArray(typeof(string));
		}

		private string Select(string name, string[] values, string[] texts, string selected, string onChange)
		{
			StringBuilder sb = new StringBuilder("<select name=\"" + UniqueID + "$" + name + "\"" + (onChange == "" ? "" : " onchange=\"" + onChange + "\"") + ">");
			for (int i = 0; i < values.Length; i++)
				sb.Append("<option value=\"" + Encode(values[i]) + "\"" + (values[i] == selected ? " selected=\"selected\"" : "") + ">" + Encode(texts[i]) + "</option>");
			return sb.Append("</select> ").ToString();
		}

		private string Button(string text)
		{
			return "<input type=\"submit\" name=\"" + UniqueID + "\" value=\"" + Encode(text) + "\" /> ";
		}

		private static string Encode(string text)
		{
			return HttpUtility.HtmlEncode(text);
		}
	}
}
