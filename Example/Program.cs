using ResultWriter;

namespace Example
{
    public class Program
    {
        /// <summary>
        /// One set with an integer reading by channel id, a float and a counter reading by name,
        /// printed as the monitor's document.
        /// </summary>
        public static void Main()
        {
            var set = new XmlResultSet();
            set.Add(new Result(0) { Type = ResultType.Integer, ValueI = 42 });
            set.Add(new Result("Load") { Type = ResultType.Float, ValueF = 0.75 });
            set.Add(new Result("Packets") { Type = ResultType.Counter, ValueI = 1200 });
            set.Message = "Three readings";
            set.print();
        }
    }
}
