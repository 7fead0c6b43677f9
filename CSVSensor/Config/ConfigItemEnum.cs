/*
 * Config item whose value must be one of the member names of enum type T.
 */
using System;

namespace CSVSensor.Config
{
    class ConfigItemEnum<T> : ConfigItem
    {
        public T enumValue
        {
            get
            {
                return (T)this.Value;
            }
        }


        public ConfigItemEnum(string name, string parameterName, string description, bool isMandatory)
            : base(name, parameterName, description, isMandatory)
        {
        }

        public ConfigItemEnum(string name, string parameterName, string description, int defaultValue)
            : base(name, parameterName, description, defaultValue)
        {
        }

        internal override bool Parse(string value)
        {

            // Only exact, case-sensitive member names are accepted. Value then holds the boxed
            // enum member, which enumValue casts back to T.
            if (Enum.IsDefined(typeof(T), value))
            {
                Value = Enum.Parse(typeof(T), value);
            }
            else
            {
                // The error lists every valid name, e.g. "List | GetData" for Program.Action; the
                // trailing " | " is cut off by removing its three characters.
                string enumValues = "";
                foreach (var val in Enum.GetNames(typeof(T)))
                {
                    enumValues += val + " | ";
                }
                enumValues = enumValues.Substring(0, enumValues.Length -3); //remove the last seperator
                throw new ConfigException(String.Format("The value for Parameter {0} is invalid. Valid values are: {1}", Name,enumValues));
            }            
            return true;
        }

    }
}
