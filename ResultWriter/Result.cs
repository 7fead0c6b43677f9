/*
 * Result holds one channel reading and writes it as a "result" element under a given XML element.
 * One constructor sets a channel name and another sets a numeric id, and appendTo writes the name
 * when there is one and the id otherwise. Type decides three things: the float flag, the mode
 * text, and whether ValueI or ValueF fills the Value element. State is not written here;
 * XmlResultSet reads it to rank the whole set.
 */
using System;
using System.Globalization;
using System.Xml;

namespace ResultWriter
{
    public class Result
    {
        /// <summary>
        /// Written only when ChannelName is null or empty, so a named result never shows its id.
        /// </summary>
        public int ChannelId { get; private set; }
        public string ChannelName { get; private set; }
        public ResultState State { get; set; }
        public ResultType Type { get; set; }
        public int ValueI { get; set; }
        public double ValueF { get; set; }
        public bool HasChanged { get; set; }

        /// <summary>
        /// The other two constructors chain here, so every Result starts with HasChanged false.
        /// </summary>
        public Result()
        {
            HasChanged = false;
        }

        public Result(string channelName)
            : this()
        {
            ChannelName = channelName;
        }

        public Result(int channelId)
            : this()
        {
            ChannelId = channelId;
        }

        /// <summary>
        /// root must belong to a document, because every element is created through
        /// root.OwnerDocument.
        /// </summary>
        internal void appendTo(XmlElement root)
        {
            var result = root.OwnerDocument.CreateElement("result");
            root.AppendChild(result);

            // For example, new Result(5) leaves ChannelName null and writes ChannelId with the
            // text 5, while new Result("cpu") writes Channel with the text cpu.
            if (String.IsNullOrEmpty(ChannelName))
            {
                var channel = root.OwnerDocument.CreateElement("ChannelId");
                result.AppendChild(channel);
                channel.InnerText = ChannelId.ToString();
            }
            else
            {
                var channel = root.OwnerDocument.CreateElement("Channel");
                result.AppendChild(channel);
                channel.InnerText = ChannelName;
            }

            // The empty Value element is appended here to keep it second among the children; the
            // switch at the end fills in its text.
            var value = root.OwnerDocument.CreateElement("Value");
            result.AppendChild(value);

            var type = root.OwnerDocument.CreateElement("float");
            result.AppendChild(type);
            type.InnerText = (Type == ResultType.Float ? "1" : "0");

            var mode = root.OwnerDocument.CreateElement("mode");
            result.AppendChild(mode);
            mode.InnerText = (Type == ResultType.Counter ? "Difference" : "Absolute");

            // When HasChanged is false, no notifyChanged element is written at all, rather than
            // one saying false.
            if (HasChanged)
            {
                var hasChanged = root.OwnerDocument.CreateElement("notifyChanged");
                result.AppendChild(hasChanged);
                hasChanged.InnerText = "true";
            }

            // A Counter reading is a difference-mode integer, so it writes ValueI like Integer.
            switch (Type)
            {
                case ResultType.Integer:
                case ResultType.Counter:
                    value.InnerText = ValueI.ToString();
                    break;

                case ResultType.Float:
                    // The invariant culture keeps '.' as the decimal separator and every decimal,
                    // so 3.14159 stays 3.14159 whatever the machine's culture.
                    value.InnerText = ValueF.ToString(CultureInfo.InvariantCulture);
                    break;
            }
        }
    }
}
