namespace ResultWriter
{
    /// <summary>
    /// Selects both the value field that is written and the float flag and mode reported.
    /// </summary>
    public enum ResultType
    {
        /// <summary>
        /// Sensor value is an Integer value
        /// </summary>
        Integer,

        /// <summary>
        /// Sensor value is a floating point value
        /// </summary>
        Float,

        /// <summary>
        /// Sensor value is a 'difference' value
        /// </summary>
        Counter 
    };
}
