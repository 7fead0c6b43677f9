/*
 * Describes one named setting: its display name, lower-cased command-line name, description,
 * whether it is required, its value and the items it depends on. The base Parse stores the
 * argument text unchanged, and subclasses override it to convert and validate. checkIntegrity
 * reports a missing required value. When this item has a value, it also checks each dependency as
 * if that dependency were required.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace CSVSensor.Config
{
    public class ConfigItem
    {
        public virtual string Name { get; protected set; }
        public virtual object Value { get; protected set; }
        public virtual string ParameterName { get; protected set; }
        public virtual string Description { get; protected set; }
        public virtual bool IsMandatory { get; protected set; }
        public virtual IList<ConfigItem> Dependencies { get; protected set; }

        public ConfigItem(string name, string parameterName,string description, bool isMandatory)
        {
            this.Name = name;
            this.ParameterName = parameterName.ToLower();
            this.Description = description;
            this.IsMandatory = isMandatory;
            this.Dependencies = new List<ConfigItem>();
        }
        /// <summary>
        /// Sets a starting value and makes the item optional, so it passes the integrity check even
        /// when it is never given on the command line.
        /// </summary>
        public ConfigItem(string name, string parameterName, string description, object defaultValue)
            : this(name, parameterName, description, false)
        {
            Value = defaultValue;
        }


        /// <summary>
        /// parses the value of an argument
        /// </summary>
        /// <param name="Argument"></param>
        internal virtual bool Parse(string Argument)
        {
            if (String.IsNullOrEmpty(Argument))
            {
                return false;
            }
            this.Value = Argument;

            return true;
        }

        /// <summary>
        /// Checks the Integrity of the Item ie a mandatory item
        /// has a value set etc. Returns the Errortext in the out parameter
        /// </summary>
        /// <param name="errorText"></param>
        /// <returns></returns>
        public virtual bool checkIntegrity(out string errorText,bool force =false)
        {
            errorText = String.Empty;
            bool result = true;
            // force lets a dependency be treated as mandatory only because the item that owns it
            // has a value.
            if (IsMandatory || force)
            {
                if (Value == null)
                {
                    result = false;
                    errorText += String.Format("Missing mandatory parameter {0} (-{1}=)\r\n", Name, ParameterName);
                }
            }
            if (Value != null)
            {
                foreach (var dependencyItem in Dependencies)
                {
                    string depErrorText;
                    // The check is recursive: a dependency's own dependencies are checked too when
                    // it has a value, and its messages are nested under this item's name.
                    if (!dependencyItem.checkIntegrity(out depErrorText, true))
                    {
                        result = false;
                        errorText += String.Format("Missing dependancies for {0}:\r\n{1}", Name, depErrorText);
                    }
                }
            
            }

            return result;
        }
    }
}
