/*
 * Config item that parses its argument as an int and checks it against optional inclusive bounds.
 */
using System;
using System.Globalization;
using System.Linq;

namespace CSVSensor.Config
{
    class ConfigItemInteger : ConfigItem
    {

        /// <summary>
        /// Null means there is no bound on that side.
        /// </summary>
        public Nullable<int> Minimum { get; set; }
        public Nullable<int> Maximum { get; set; }

        public ConfigItemInteger(string name, string parameterName, string description, bool isMandatory)
            : base(name, parameterName, description, isMandatory)
        {
            Minimum = null;
            Maximum = null;
        }

        public ConfigItemInteger(string name, string parameterName, string description, int defaultValue)
            : base(name, parameterName, description, defaultValue)
        {
            Minimum = null;
            Maximum = null;
        }

        internal override bool Parse(string value)
        {

            int parsedValue;
            // NumberStyles.Any with en-US formatting accepts forms such as " 1,000 " as 1000,
            // along with signs and currency symbols; anything that does not parse raises a
            // ConfigException.
            if (int.TryParse(value, NumberStyles.Any, CultureInfo.GetCultureInfo("en-US").NumberFormat, out parsedValue))
            {
                this.Value = parsedValue;
            }
            else
            {
                throw new ConfigException(String.Format("Integer exspected for Parameter {0}.", Name));
            }

            // With Minimum 1 and Maximum 10, the values 0 and 11 are rejected, while 1 and 10
            // pass.
            if ((Minimum != null && (int)Value < Minimum && Minimum!=null) ||
               (Maximum != null && (int)Value > Maximum && Maximum!= null))
            {
                throw new ConfigException(String.Format("Value for Parameter {0} is too high. The value must be between {1} and {2}", Name, Minimum, Maximum));
            }
            return true;
        }
    }
}
