/*
 * Severity levels for a reading, which XmlResultSet ranks Ok, Warning, Error.
 */
namespace ResultWriter
{
    public enum ResultState
    {
        Ok,
        Warning,
        Error
    }
}
