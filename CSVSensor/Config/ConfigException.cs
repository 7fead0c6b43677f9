/*
 * Exception type that parseArguments catches, so that a bad argument adds an error message instead
 * of stopping the parse.
 */
using System;

namespace CSVSensor.Config
{
    class ConfigException:Exception
    {

        public ConfigException(string message)
            : base(message)
        {
        }

        public ConfigException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
