/*
 * Holds the program's configuration items in one shared instance and fills their values from
 * command-line arguments. Callers first add ConfigItem objects to Items, then call parseArguments
 * once. Each argument is matched to an item by its parameter name and handed to that item's Parse,
 * and afterwards every item's integrity check runs. Values are read back by item name through the
 * indexer.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace CSVSensor.Config
{
    public class Config
    {

        /// <summary>
        /// Created by the first read of Instance and shared by every caller afterward.
        /// </summary>
        private static Config _instance;

        public static Config Instance
        {
            get
            {
                if (_instance == null)
                {
                    _instance = new Config();
                }
                return _instance;
            }
        }

        private Config()
        {
            Items = new Collection<ConfigItem>();
        }

        /// <summary>
        /// Returns a value for the given Config Item Name
        /// Throws an Exception if there is no config item with the given name
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public object this[string name]
        {
            get
            {
                // Names are compared lower-cased, so "host" finds the item named Host; the first
                // match wins.
                foreach (var item in Items)
                {
                    if (item.Name.ToLower().Equals(name.ToLower()))
                        return item.Value;
                }
                throw new IndexOutOfRangeException(String.Format("Could not find any Entry for the Key {0}", name));
            }
        }

        public ICollection<ConfigItem> Items
        { get; private set; }

        /// <summary>
        /// Parses the given Arguments
        /// </summary>
        /// <param name="args"></param>
        /// <param name="errorText"></param>
        /// <returns></returns>
        public bool parseArguments(string[] args, out string errorText)
        {
            errorText = String.Empty;
            bool parseResult = true;
            
            // Every argument is tried even after one fails, so all problems are reported at once,
            // joined with " - ".
            foreach (var arg in args)
            {
                try
                {
                    parseResult &= parseArgument(arg);
                }
                catch (ConfigException ex)
                {
                    if(!string.IsNullOrEmpty(errorText))
                        errorText += " - ";
                    errorText += ex.Message;
                    parseResult = false;
                }
            }
            string integretyErrors;
            // Integrity is checked only after all arguments are parsed, so the order of the
            // arguments does not matter for mandatory items.
            parseResult &= checkIntegrity(out integretyErrors);
            errorText += integretyErrors;
            return parseResult;
        }

        /// <summary>
        /// Parses an argument into its config value
        /// </summary>
        /// <param name="arg"></param>
        /// <returns></returns>
        private bool parseArgument(string arg)
        {
            /*
             * args have the form -argument_name=value
             */
            if (arg.Length < 4 || arg[0] != '-' || arg.IndexOf('=') == -1)
            {
                throw new ConfigException(String.Format("Argument {0} is invalid.", arg));
            }

            // The name lies between the leading '-' and the first '='. It is lower-cased to match
            // ParameterName, which ConfigItem stores lower-cased. "-=ab" passes the length test
            // but gives an empty name.
            string parameterName = arg.Substring(1, arg.IndexOf('=') - 1).ToLower();
            if (parameterName.Length == 0)
            {
                throw new ConfigException(String.Format("Argument {0} is invalid.", arg));
            }

            foreach (var item in Items)
            {
                if (item.ParameterName.Equals(parameterName))
                {
                    // Only the first '=' splits, so "-pass=a=b" gives the value "a=b"; a value
                    // that is blank after trimming is rejected.
                    string argumentText = arg.Substring(arg.IndexOf('=') + 1).Trim();
                    if (argumentText.Length > 0)
                        return item.Parse(argumentText);
                    throw new ConfigException(String.Format("Argument {0} does not specify a value.", arg));
                }
            }
            throw new ConfigException(String.Format("Unknown Parametername {0}", parameterName));
        }


        private bool checkIntegrity(out string errorText)
        {
            bool result = true;
            errorText = String.Empty;
            foreach (var item in Items)
            {
                string localErrorText;
                result &= item.checkIntegrity(out localErrorText);
                errorText += localErrorText;
            }
            return result;
        }
    }
}
