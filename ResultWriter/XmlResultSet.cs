/*
 * XmlResultSet collects Result objects and prints them as one UTF-8 XML document on standard
 * output. print builds the declaration and a prtg root element. If any result is an error, the
 * root holds only an error flag; otherwise it holds each result's element in the order they were
 * added. A text element carrying Message always comes last. Message keeps the first non-Ok text it
 * is given.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace ResultWriter
{
    public class XmlResultSet
    {
        public const string OKMessage = "Ok";

        private IList<Result> _results = new List<Result>();
        private string _message = XmlResultSet.OKMessage;

        public String Message
        {
            get { return _message; }
            // For example, setting "disk low" and then "cpu high" leaves "disk low". Setting "Ok"
            // changes nothing, so a later message can still be taken.
            set 
            { 
                if (_message == OKMessage)
                {
                    _message = value;
                }
            }
        }

        public bool TriggerChange { get; set; }
        public bool HasChanged { get; set; }

        public XmlResultSet()
        {
            _message = XmlResultSet.OKMessage;
            HasChanged = false;
            TriggerChange = false;
        }

        public void Add(Result item)
        {
            _results.Add(item);
        }

        public void print()
        {
            if (_results.Count > 0)
            {
                // The set's HasChanged is copied onto the first result only, so at most one
                // notifyChanged element appears.
                _results[0].HasChanged = this.HasChanged;
            }

            XmlDocument responseXml = new XmlDocument();
            responseXml.AppendChild(responseXml.CreateXmlDeclaration("1.0", "UTF-8", "yes"));

            var prtg = responseXml.CreateElement("prtg");
            responseXml.AppendChild(prtg);
            // On Error, no result elements are written, so their values are dropped from the
            // output.
            if (State == ResultState.Error)
            {
                var error = responseXml.CreateElement("error");
                error.InnerText = "1";
                prtg.AppendChild(error);
            }
            else
            {
                foreach (var result in _results)
                {
                    result.appendTo(prtg);
                }
            }

            {
                var text = responseXml.CreateElement("text");
                text.InnerText = Message;
                prtg.AppendChild(text);
            }

            // UTF8Writer reports UTF-8 as its encoding, so the text it writes is UTF-8, matching
            // the UTF-8 declaration added above.
            responseXml.Save(new UTF8Writer(Console.OpenStandardOutput()));
        }

        public ResultState State
        {
            get
            {
                // The check returns as soon as it meets an Error. Otherwise Warning outranks Ok,
                // so the states Ok, Warning, Ok give Warning, and an empty set gives Ok.
                var worst = ResultState.Ok;

                foreach (var result in _results)
                {
                    if (result.State == ResultState.Error)
                    {
                        return ResultState.Error;
                    }
                    else if (result.State == ResultState.Warning)
                    {
                        worst = ResultState.Warning;
                    }
                }

                return worst;
            }
        }
    }
}
