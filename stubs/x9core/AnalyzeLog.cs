// Stand-in for the X9 viewer's object model (x9View): the log messages ImageFile reports, the
// callbacks it reports them and its progress through, and the log columns of the viewer's settings.
using System;

namespace x9View
{
    /// <summary>Receives each problem found: its kind, the node and record it is in, the layout field (-1 for none), the message and its argument.</summary>
    public delegate void LogDelegate(x9LogMessageType type, x9Obj obj, BaseRecord record, int field, LogMessage message, object arg, bool warning);

    /// <summary>Receives progress; setting cancel stops the work.</summary>
    public delegate void ProgressDelegate(int percentComplete, int recordsProcessed, object userContext, ref bool cancel);

    public enum x9LogMessageType
    {
        k_File,
        k_Record,
        k_Field,
        k_Control
    }

    /// <summary>A message text; {0} takes the argument logged with it.</summary>
    public sealed class LogMessage
    {
        internal static readonly LogMessage CannotRead = new LogMessage("The file cannot be read: {0}");
        internal static readonly LogMessage CannotWrite = new LogMessage("The file cannot be written: {0}");
        internal static readonly LogMessage FileExists = new LogMessage("{0} already exists");
        internal static readonly LogMessage Needs180Licence = new LogMessage("X9.100-180 files need a licence");
        internal static readonly LogMessage Cancelled = new LogMessage("Cancelled");
        internal static readonly LogMessage Truncated = new LogMessage("The file ends inside this record, after {0} bytes");
        internal static readonly LogMessage Misplaced = new LogMessage("A type {0} record does not belong here");
        internal static readonly LogMessage UnknownType = new LogMessage("Record type {0} has no layout");
        internal static readonly LogMessage RecordLength = new LogMessage("The record is {0} bytes long, not 80");
        internal static readonly LogMessage ImageLengths = new LogMessage("The record is {0} bytes long, which its key, signature and image lengths do not give");
        internal static readonly LogMessage NotNumeric = new LogMessage("The field must hold digits only");
        internal static readonly LogMessage NotDate = new LogMessage("The field must hold a date YYYYMMDD");
        internal static readonly LogMessage NotPrintable = new LogMessage("The field holds a character that is not printable");
        internal static readonly LogMessage ControlMismatch = new LogMessage("The records this covers give {0}");

        internal readonly string Text;

        LogMessage(string text) => Text = text;
    }

    /// <summary>One logged problem, as the log callback received it.</summary>
    public class AnalyzeLogItem
    {
        internal readonly x9LogMessageType Type;
        internal readonly x9Obj Obj;
        internal readonly BaseRecord Record;
        internal readonly int Field;
        internal readonly LogMessage Message;
        internal readonly object Arg;
        internal readonly bool Warning;

        public AnalyzeLogItem(x9LogMessageType type, x9Obj obj, BaseRecord record, int field, LogMessage message, object arg, bool warning)
        {
            Type = type;
            Obj = obj;
            Record = record;
            Field = field;
            Message = message;
            Arg = arg;
            Warning = warning;
        }
    }

    /// <summary>A column of the analysis log: where it is shown, which text it holds, and its title.</summary>
    public class LogColumn
    {
        public static readonly Guid m_guidType = Id(1);
        static readonly Guid guidSeverity = Id(2), guidLocation = Id(3), guidRecord = Id(4), guidField = Id(5), guidMessage = Id(6), guidValue = Id(7);

        public int m_displayIndex;
        public Guid m_guid;
        public string m_title;

        static Guid Id(int n) => new Guid(n, 0x7839, 0, new byte[8]);

        internal static LogColumn[] Defaults()
        {
            Guid[] guids = { m_guidType, guidSeverity, guidLocation, guidRecord, guidField, guidMessage, guidValue };
            string[] titles = { "Type", "Severity", "Location", "Record", "Field", "Message", "Value" };
            var columns = new LogColumn[guids.Length];
            for (int i = 0; i < columns.Length; i++)
                columns[i] = new LogColumn { m_displayIndex = i, m_guid = guids[i], m_title = titles[i] };
            return columns;
        }

        /// <summary>The text of one column for one logged problem; absolute numbers items through the whole file.</summary>
        public static string GetText(AnalyzeLogItem item, Guid guid, bool absolute)
        {
            BaseRecord rec = item.Record;
            bool inField = rec != null && item.Field >= 0;
            if (guid == m_guidType)
                return item.Type.ToString().Substring(2);
            if (guid == guidSeverity)
                return item.Warning ? "Warning" : "Error";
            if (guid == guidLocation)
                return item.Obj == null ? "" : item.Obj.Location(absolute);
            if (guid == guidRecord)
                return rec == null ? "" : rec.Number + " (type " + rec.Type + ")";
            if (guid == guidField)
                return inField ? rec.Layout[item.Field].Name : "";
            if (guid == guidMessage)
                return string.Format(item.Message.Text, item.Arg);
            if (guid == guidValue)
                return inField ? rec.Field(item.Field) : "";
            return "";
        }
    }

    /// <summary>The viewer's settings that the analysis log uses.</summary>
    public class Settings
    {
        /// <summary>Number items, bundles and cash letters through the whole file rather than within their parent.</summary>
        public bool UseAbsoluteIndices { get; set; }

        public LogColumn[] m_logColumns;

        /// <summary>The stand-in keeps no saved settings, so Load sets the default columns and numbering.</summary>
        public void Load()
        {
            UseAbsoluteIndices = false;
            m_logColumns = LogColumn.Defaults();
        }
    }

    /// <summary>State carried through one piece of work: the last percentage reported and whether a cancel came.</summary>
    public class UserContext
    {
        internal int Percent = -1;
        internal bool Cancelled;

        public void Reset()
        {
            Percent = -1;
            Cancelled = false;
        }
    }
}
