// Stand-in for the X9 viewer's object model (x9View): an X9.37 file, read, grouped into items,
// checked against the record layouts and control totals, and written back.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace x9View
{
    public class ImageFile
    {
        readonly List<BaseRecord> records = new List<BaseRecord>();
        readonly List<x9Item> items = new List<x9Item>();
        bool bigEndian = true;

        /// <summary>Lets Open and Save take the X9.100-180 standards.</summary>
        public bool Allow180Files { get; set; }

        /// <summary>Makes Save set each written control field (addendum counts, 70, 90 and 99 counts and totals) to what the written records give.</summary>
        public bool UpdateFields { get; set; }

        public FileType Type { get; set; }
        public CodePage Encoding { get; set; }
        public ByteOrder Order { get; set; }
        public string FileName { get; set; }
        public StandardsVersion StandardsLevel { get; set; }
        public string ErrorMessage { get; private set; }

        /// <summary>The file node that Parse builds; null before it.</summary>
        public x9Obj Root { get; private set; }

        public int ItemCount => items.Count;

        public x9Item GetItem(int index) => items[index];

        /// <summary>The standard to read and write by. The stand-in has the X9.37 layouts for all of them.</summary>
        public void SetVersion(StandardsVersion version) => StandardsLevel = version;

        /// <summary>
        /// Reads the file's records, with big- or little-endian length prefixes and EBCDIC or ASCII
        /// text. A record the file ends inside is kept and marked. The stand-in reads the whole file
        /// and never writes to it, so it reads alike whatever readOnly says.
        /// </summary>
        public bool Open(string path, LogDelegate log, ProgressDelegate progress, UserContext userContext, bool readOnly)
        {
            Close();
            FileName = path;
            if (!Allowed())
                return Fail(log, LogMessage.Needs180Licence, null);
            byte[] data;
            try
            {
                data = File.ReadAllBytes(path);
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                return Fail(log, LogMessage.CannotRead, e.Message);
            }

            // The standard order is big-endian; a first length that does not fit the file says otherwise.
            bigEndian = data.Length < 4 || ReadLength(data, 0, true) <= data.Length - 4;
            bool ebcdic = data.Length > 4 && data[4] >= 0xF0;
            for (int pos = 0; pos < data.Length;)
            {
                long length = pos + 4 <= data.Length ? ReadLength(data, pos, bigEndian) : -1;
                int start = Math.Min(pos + 4, data.Length);
                bool truncated = length < 0 || length > data.Length - start;
                int count = truncated ? data.Length - start : (int)length;
                byte[] record = new byte[count];
                Array.Copy(data, start, record, 0, count);
                records.Add(new BaseRecord(record, records.Count + 1, ebcdic, truncated));
                pos = start + count;
                if (!Progress(progress, userContext, records.Count, (int)(pos * 100L / data.Length)))
                {
                    records.Clear();
                    return Fail(log, LogMessage.Cancelled, null);
                }
            }
            return true;
        }

        /// <summary>
        /// Groups the records into cash letters, bundles and items. A record out of place is marked
        /// for Analyze to report, so Parse itself logs nothing.
        /// </summary>
        public bool Parse(LogDelegate log, ProgressDelegate progress, UserContext userContext, bool absoluteIndices)
        {
            Root = new x9Obj(null);
            items.Clear();
            int[] counts = new int[4];
            x9Obj Add(x9Obj child)
            {
                child.Parent.Children.Add(child);
                child.Number = absoluteIndices ? ++counts[child.Level] : child.Parent.Children.Count;
                return child;
            }

            x9Obj letter = null, bundle = null;
            x9Item item = null;
            for (int i = 0; i < records.Count; i++)
            {
                BaseRecord r = records[i];
                switch (r.Type)
                {
                    case "01":
                        r.Misplaced = i != 0;
                        r.Owner = Root;
                        break;
                    case "10":
                        r.Misplaced = letter != null;
                        r.Owner = letter = Add(new x9Obj(Root));
                        bundle = item = null;
                        break;
                    case "20":
                        r.Misplaced = letter == null || bundle != null;
                        letter ??= Add(new x9Obj(Root));
                        r.Owner = bundle = Add(new x9Obj(letter));
                        item = null;
                        break;
                    case "25":
                    case "31":
                        r.Misplaced = bundle == null;
                        letter ??= Add(new x9Obj(Root));
                        bundle ??= Add(new x9Obj(letter));
                        r.Owner = item = (x9Item)Add(new x9Item(bundle));
                        items.Add(item);
                        break;
                    case "70":
                        r.Misplaced = bundle == null;
                        r.Owner = bundle ?? letter ?? Root;
                        bundle = item = null;
                        break;
                    case "90":
                        r.Misplaced = letter == null || bundle != null;
                        r.Owner = letter ?? Root;
                        letter = bundle = item = null;
                        break;
                    case "99":
                        r.Misplaced = letter != null || i != records.Count - 1;
                        r.Owner = Root;
                        break;
                    default:
                        r.Misplaced = item == null && Layouts.ItemRecords.Contains(r.Type);
                        r.Owner = item ?? bundle ?? letter ?? Root;
                        break;
                }
                r.Owner.Components.Add(r);
                if (!Progress(progress, userContext, i + 1, (i + 1) * 100 / records.Count))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Checks every record, in file order: its place, its length, each layout field's content,
        /// and its control fields against the records they cover. Each problem goes to log.
        /// </summary>
        public bool Analyze(LogDelegate log, ProgressDelegate progress, UserContext userContext)
        {
            ILookup<BaseRecord, (BaseRecord Record, int Field, long Value)> controls = Layouts.ControlValues(records).ToLookup(c => c.Record);
            for (int i = 0; i < records.Count; i++)
            {
                BaseRecord r = records[i];
                void Report(x9LogMessageType type, int field, LogMessage message, object arg, bool warning = false) => log(type, r.Owner, r, field, message, arg, warning);

                if (r.Truncated)
                    Report(x9LogMessageType.k_Record, -1, LogMessage.Truncated, r.Data.Length);
                if (r.Misplaced)
                    Report(x9LogMessageType.k_Record, -1, LogMessage.Misplaced, r.Type);
                Field[] layout = r.Layout;
                if (layout == null)
                {
                    if (!Layouts.Unchecked.Contains(r.Type))
                        Report(x9LogMessageType.k_Record, -1, LogMessage.UnknownType, r.Type, true);
                }
                else
                {
                    if (r.Type == "52" ? !ImageLengthsAddUp(r.Text) : r.Data.Length != 80)
                        Report(x9LogMessageType.k_Record, -1, r.Type == "52" ? LogMessage.ImageLengths : LogMessage.RecordLength, r.Data.Length);
                    for (int f = 0; f < layout.Length; f++)
                    {
                        string value = r.Field(f);
                        if (value.Length < layout[f].Length)
                            continue;
                        if (layout[f].Kind == 'N' && !value.All(c => c >= '0' && c <= '9'))
                            Report(x9LogMessageType.k_Field, f, LogMessage.NotNumeric, null);
                        else if (layout[f].Kind == 'D' && !DateTime.TryParseExact(value, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out _))
                            Report(x9LogMessageType.k_Field, f, LogMessage.NotDate, null);
                        else if (layout[f].Kind == 'A' && value.Contains('\uFFFD'))
                            Report(x9LogMessageType.k_Field, f, LogMessage.NotPrintable, null);
                    }
                }
                foreach (var control in controls[r])
                {
                    string expected = control.Value.ToString().PadLeft(layout[control.Field].Length, '0');
                    if (r.Field(control.Field) != expected)
                        Report(x9LogMessageType.k_Control, control.Field, LogMessage.ControlMismatch, expected);
                }
                if (!Progress(progress, userContext, i + 1, (i + 1) * 100 / records.Count))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Writes the records to FileName in the code page and byte order they were read in. With
        /// selectedOnly only the selected items are written (the unselected ones if invertSelection);
        /// with dropEmpty a bundle or cash letter left with no item is left out; without
        /// includeImages the 50, 52 and 54 records are left out. An existing file is replaced only
        /// with overwrite. The stand-in copies 61 credit records as they are, whatever
        /// extendedCreditAmounts says.
        /// </summary>
        public bool Save(bool selectedOnly, bool dropEmpty, LogDelegate log, bool includeImages, bool invertSelection, ProgressDelegate progress, UserContext userContext, bool overwrite, bool extendedCreditAmounts)
        {
            ErrorMessage = null;
            if (!Allowed())
                return Fail(log, LogMessage.Needs180Licence, null);
            if (!overwrite && File.Exists(FileName))
                return Fail(log, LogMessage.FileExists, FileName);

            bool Kept(x9Obj o) => o is x9Item ? !selectedOnly || o.IsSelected != invertSelection : !dropEmpty || o.Level == 0 || o.Children.Any(Kept);
            List<BaseRecord> output = records.Where(r => Kept(r.Owner) && (includeImages || !Layouts.ImageRecords.Contains(r.Type))).ToList();
            var controls = Layouts.ControlValues(UpdateFields ? output : new List<BaseRecord>()).ToLookup(c => c.Record);
            try
            {
                using (FileStream stream = File.Create(FileName))
                {
                    for (int i = 0; i < output.Count && !userContext.Cancelled; i++)
                    {
                        byte[] data = output[i].Data;
                        foreach (var control in controls[output[i]])
                            data = output[i].WithField(data, control.Field, control.Value);
                        byte[] length = BitConverter.GetBytes(data.Length);
                        if (BitConverter.IsLittleEndian == bigEndian)
                            Array.Reverse(length);
                        stream.Write(length, 0, 4);
                        stream.Write(data, 0, data.Length);
                        Progress(progress, userContext, i + 1, (i + 1) * 100 / output.Count);
                    }
                }
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                return Fail(log, LogMessage.CannotWrite, e.Message);
            }
            if (userContext.Cancelled)
            {
                File.Delete(FileName);
                return Fail(log, LogMessage.Cancelled, null);
            }
            return true;
        }

        public void Close()
        {
            records.Clear();
            items.Clear();
            Root = null;
        }

        bool Allowed() => Allow180Files || (StandardsLevel != StandardsVersion.k_X9_100_180_2006 && StandardsLevel != StandardsVersion.k_Canadian_X9_100_180_2006);

        bool Fail(LogDelegate log, LogMessage message, object arg)
        {
            ErrorMessage = string.Format(message.Text, arg);
            log?.Invoke(x9LogMessageType.k_File, Root, null, -1, message, arg, false);
            return false;
        }

        /// <summary>Reports a new percentage to the callback; false once it asks to cancel.</summary>
        static bool Progress(ProgressDelegate progress, UserContext userContext, int done, int percent)
        {
            if (percent != userContext.Percent)
            {
                bool cancel = false;
                userContext.Percent = percent;
                progress?.Invoke(percent, done, userContext, ref cancel);
                userContext.Cancelled = cancel;
            }
            return !userContext.Cancelled;
        }

        static long ReadLength(byte[] data, int pos, bool bigEndian)
        {
            long length = 0;
            for (int i = 0; i < 4; i++)
                length = (length << 8) | data[pos + (bigEndian ? i : 3 - i)];
            return length;
        }

        /// <summary>
        /// A 52 record: the key length (k) at 102, the signature length (s) after the key, the image
        /// length (n) after the signature, and the image data starting at byte 118 + k + s.
        /// </summary>
        static bool ImageLengthsAddUp(string text)
        {
            return Number(text, 101, 4, out int key) && Number(text, 105 + key, 5, out int signature)
                && Number(text, 110 + key + signature, 7, out int image) && 117 + key + signature + image == text.Length;
        }

        static bool Number(string text, int start, int length, out int value)
        {
            value = 0;
            return start + length <= text.Length && int.TryParse(text.Substring(start, length), NumberStyles.None, CultureInfo.InvariantCulture, out value);
        }
    }
}
