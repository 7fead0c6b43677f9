/*
 * Holds one output channel's settings and renders them as the XML fields for a single result
 * entry. A non-negative Id gives the short form, which holds only the channel id. Otherwise the
 * name, unit, custom unit (when the unit is "custom") and the difference or absolute mode are
 * written.
 */
using System;
using System.Text;

namespace SQLSensorAdv
{
    public class Channel
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string Selector { get; set; }
        public string Unit { get; set; }
        public string CustomUnit { get; set; }
        public bool IsDif { get; set; }

        public Channel()
        {
            // -1 marks a named channel, so getXmlDescription writes the full field set.
            this.Id = -1;
        }

        public string getXmlDescription()
        {
            StringBuilder sb = new StringBuilder();
            if (this.Id >= 0)
            {
                sb.AppendFormat("\t\t<ChannelId>{0}</ChannelId>\r\n", this.Id);
            }
            else
            {
                sb.AppendFormat("\t\t<Channel>{0}</Channel>\r\n", this.Name);
                sb.AppendFormat("\t\t<Unit>{0}</Unit>\r\n", this.Unit);
                if (this.Unit.Trim().ToLower() == "custom")
                {
                    sb.AppendFormat("\t\t<CustomUnit>{0}</CustomUnit>\r\n", this.CustomUnit);
                }
                sb.AppendFormat("\t\t<Mode>{0}</Mode>\r\n", this.IsDif ? "Difference" : "Absolute");
            }
            return sb.ToString();
        }
    }
}
