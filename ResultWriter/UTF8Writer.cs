using System.Text;
using System.IO;

namespace ResultWriter
{
    // Desired UTF-8'ness: because of StreamWriter's
    // implementation, this subclass is necessary!
    internal class UTF8Writer : StreamWriter
    {
        /// <summary>
        /// Reporting UTF-8 here keeps the encoding named in the XML declaration in line with the
        /// writer.
        /// </summary>
        public override Encoding Encoding
        {
            get
            {
                return Encoding.UTF8;
            }
        }

        public UTF8Writer(Stream stream)
            : base(stream)
        {
        }        
    }
}
