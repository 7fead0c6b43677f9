/*
 * Checks a SIP server by sending OPTIONS requests over a connected UdpClient and reports the
 * outcome as <prtg> XML on standard output. run builds each request, performQuery sends it and
 * waits for one datagram while recording Duration, and getStatus reads the numeric status. When
 * the server answers 401 or 407, the next request carries a digest header that getAuthString
 * builds from that challenge. udpClient, Duration and the Call-ID in guid are shared by these
 * calls, so performQuery works only after run has created the client.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Globalization;

namespace SipOptionsPingSensor
{
    class SipPinger
    {
        private string Host { get; set; }
        private string Username { get; set; }
        private string Password { get; set; }
        private int Port { get; set; }
        /// <summary>
        /// Milliseconds, converted from seconds in the constructor; performQuery compares elapsed
        /// time against it.
        /// </summary>
        private int Timeout { get; set; }
        private int Retrys { get; set; }
        private UdpClient udpClient;

        /// <summary>
        /// Created once per instance and sent as Call-ID in every attempt, so retries and the
        /// authenticated follow-up share one call identity while CSeq increases.
        /// </summary>
        private string guid;

        /// <summary>
        /// Time of the most recent performQuery, from just before sending until receipt or timeout;
        /// only the final successful request's value is printed.
        /// </summary>
        public TimeSpan Duration { get; private set; }

        public SipPinger(string host, int port, int timeout, int retrys, string username, string password)
        {
            this.Host = host;
            this.Port = port;
            this.Timeout = timeout * 1000;
            this.Password = password;
            this.Username = username;
            this.Retrys = retrys;
            this.guid = Guid.NewGuid().ToString().Replace("-", "");
        }

        public void run()
        {
            try
            {
                // This constructor resolves the host and connects the socket, binding a local
                // endpoint whose address and port go into the Via header.
                udpClient = new UdpClient(Host, Port);
                IPEndPoint localEP = (IPEndPoint)udpClient.Client.LocalEndPoint;
                string localIP = localEP.Address.ToString();
                int localPort = localEP.Port;
                string querystring = null;
                string response = null;
                string reason = string.Empty;

                // result is the latest status, where 999 means no reply or an unreadable one;
                // firstError and reason keep the status line reported on failure.
                int result = 0;
                int firstError = 0;
                int retries = 0;

                // The counter is tested before it increments, so Retrys=0 allows two requests
                // (0<=1 and 1<=1 pass, 2<=1 fails), enough for a challenge and its answer; in
                // general Retrys+2 requests. The incremented value also becomes the CSeq, starting
                // at 1.
                while (result != 200 && retries++ <= this.Retrys + 1)
                {
                    string authString = "";

                    if (!String.IsNullOrEmpty(querystring))
                    {
                        // Method and URI come from the previous request line: the text before the
                        // first space, and the text after " sip:" (5 characters) up to the next
                        // space, e.g. "OPTIONS sip:u@h:5060;rinstance=x SIP/2.0" yields "OPTIONS"
                        // and "u@h:5060;rinstance=x".
                        string method = querystring.Substring(0, querystring.IndexOf(' '));
                        string URI = querystring.Substring(querystring.IndexOf(' ') + 5);
                        URI = URI.Substring(0, URI.IndexOf(' '));

                        // Only a 401 or 407 in the previous response adds a header; any other
                        // status is resent without one.
                        switch (result)
                        {
                            case 401:
                            case 407:
                                authString = getAuthString(response, URI, method);
                                break;
                        }
                    }

                    // Fresh rinstance, tag and Via branch values for every attempt.
                    string rinstance = Guid.NewGuid().ToString();
                    string tag = Guid.NewGuid().ToString();

                    querystring = "";
                    querystring = querystring + string.Format("OPTIONS sip:{0}@{1}:{2};rinstance={3} SIP/2.0\r\n", this.Username, this.Host, this.Port, rinstance);
                    querystring = querystring + string.Format("Via: SIP/2.0/UDP {0}:{1};branch={2};rport\r\n", localIP, localPort, Guid.NewGuid());
                    querystring = querystring + string.Format("Max-Forwards: 70\r\n");
                    querystring = querystring + string.Format("To: \"{0}\"<sip:{0}@{1};rinstance={2}>\r\n", this.Username, this.Host, rinstance);
                    querystring = querystring + string.Format("From: \"{0}\"<sip:{0}@{1}>;tag={2}\r\n", this.Username, this.Host, tag);
                    querystring = querystring + string.Format("Call-ID: {0}\r\n", this.guid);
                    querystring = querystring + string.Format("CSeq: {0} OPTIONS\r\n", retries);
                    querystring = querystring + string.Format("User-Agent: PRTG Network Monitor\r\n");
                    querystring = querystring + authString;
                    // The empty line after Content-Length: 0 ends the headers; no body follows.
                    querystring = querystring + "Content-Length: 0\r\n\r\n";
                    response = performQuery(querystring);
                    result = getStatus(response);

                    // getStatus returns 999 for an empty or unparsable reply, which ends the loop
                    // without further attempts.
                    if (result == 999)
                    {
                        // timeout must be a fast exit
                        break;
                    }
                    else
                        if (result != 200 && ((result != 401 && result != 407) || firstError == 0))
                    {
                        // Any other non-200 status overwrites firstError, while 401 or 407 is
                        // stored only when nothing has been stored yet; so 401 then 403 reports
                        // 403, and 401 then 401 keeps the first.
                        firstError = result;
                        // Skips the space, the three-digit code and the following space, then
                        // keeps text up to the carriage return, e.g. "SIP/2.0 404 Not Found\r\n"
                        // gives "Not Found".
                        reason = response.Substring(response.IndexOf(' ') + 5);
                        reason = reason.Substring(0, reason.IndexOf('\r'));
                    }

                    // Pauses half a second after every attempt, including the last.
                    Thread.Sleep(500);
                }

                udpClient.Close();

                if (result == 200)
                {
                    // The en-US number format makes the decimal separator a period whatever the
                    // machine's culture.
                    Console.WriteLine("<prtg>\r\n" +
                        "<result>\r\n" +
                        "<channel>Response Time</channel>\r\n" +
                        "<Unit>TimeResponse</Unit>\r\n" +
                        "<Float>1</Float>\r\n" +
                        "<DecimalMode>auto</DecimalMode>\r\n" +
                        string.Format("<value>{0}</value>\r\n", this.Duration.TotalMilliseconds.ToString(CultureInfo.GetCultureInfo("en-US").NumberFormat)) +
                        "</result>\r\n" +
                        "</prtg>");
                } else if ((firstError == 401 || firstError == 407) && result != 999) {
                    // Reached when the final answer was still a challenge, since any other error
                    // status would have replaced firstError.
                    Console.WriteLine("<prtg>\r\n" +
                        "<error>1</error>\r\n" +
                        "<text>The entered username or password is incorrect</text>\r\n" +
                        "</prtg>");
                } else if (result == 999) {
                    Console.WriteLine("<prtg>\r\n" +
                        "<error>1</error>\r\n" +
                        "<text>The device did not respond within the given timeout. Please check your firewalls/routers/switches if they allow udp traffic between the system the probe is running on and the sip server.</text>\r\n" +
                        "</prtg>");
                } else {
                    Console.WriteLine("<prtg>\r\n" +
                        "<error>1</error>\r\n" +
                        string.Format("<text>Device returned errorcode: {0} {1}</text>\r\n", firstError, reason) +
                        "</prtg>");
                }
            }
            catch (SocketException)
            {
                // Raised, for example, when the host name cannot be resolved while the client is
                // created.
                Console.WriteLine("<prtg>\r\n" +
                        "<error>1</error>\r\n" +
                        string.Format("<text>No Device found at {0}:{1}</text>\r\n", this.Host, this.Port) +
                        "</prtg>");
            } catch (Exception e) {
                // Any other failure, such as a response that cannot be cut apart or the exception
                // from getAuthString, is reported with error code 2 and the full exception text.
                Console.WriteLine("<prtg>\r\n" +
                    "<error>2</error>\r\n" +
                    string.Format("<text>Unknown Exeption {0}</text>\r\n", e.ToString()) +
                    "</prtg>");
            }
        }

        /// <summary>
        /// Sends one ASCII datagram and polls Available every 10 ms until data arrives or Timeout
        /// milliseconds pass; returns the first datagram as text, or an empty string on timeout.
        /// The polling adds up to about 10 ms to Duration.
        /// </summary>
        private string performQuery(string command)
        {
            Byte[] sendBytes = new Byte[4096];
            // Receive overwrites this with the sender's address.
            IPEndPoint RemoteEP = new IPEndPoint(System.Net.IPAddress.Any, 0);
            sendBytes = Encoding.ASCII.GetBytes(command);
            bool replyArrived = true;
            DateTime start = DateTime.Now;
            udpClient.Send(sendBytes, sendBytes.Length);

            while (udpClient.Available == 0)
            {
                Thread.Sleep(10);
                if ((DateTime.Now - start).TotalMilliseconds >= this.Timeout)
                {
                    replyArrived = false;
                    break;
                }
            }

            if (replyArrived)
            {
                sendBytes = udpClient.Receive(ref RemoteEP);
                this.Duration = DateTime.Now - start;
                return Encoding.ASCII.GetString(sendBytes, 0, sendBytes.Length);
            }
            this.Duration = DateTime.Now - start;
            return string.Empty;
        }

        /// <summary>
        /// The challenge line's header name must be exactly WWW-Authenticate or Proxy-Authenticate;
        /// any other name makes the dictionary lookup at the end throw.
        /// </summary>
        private string getAuthString(string response, string URI, string method)
        {
            if (!response.Contains("Authenticate"))
            {
                throw new Exception("this is not an authrequest!");
            }

            Dictionary<string, string> authHeaderType = new Dictionary<string, string>();
            authHeaderType.Add("WWW-Authenticate", "Authorization");
            authHeaderType.Add("Proxy-Authenticate", "Proxy-Authorization");

            string realm = "";
            string nonce = "";
            string opaque = "";
            string authHeader = "";
            // Splitting on '\n' leaves '\r' at each line end; the Trim below removes it before the
            // last parameter's closing quote is cut.
            foreach (string line in response.Split('\n'))
            {
                if (line.Contains("Authenticate"))
                {
                    authHeader = line.Substring(0, line.IndexOf(':'));
                    // Parts are matched in lower case; the first part also contains the header
                    // name and "Digest realm", so realm is recognised by that prefix.
                    foreach (string part in line.Split(','))
                    {
						string p = part.ToLower();
                        if (p.Contains("digest realm"))
                        {
                            // Skips '=' and the opening quote, trims, then drops the last
                            // character as the closing quote, so ' nonce="abc"' gives 'abc'.
                            realm = part.Substring(part.IndexOf('=') + 2).Trim();
                            realm = realm.Substring(0, realm.Length - 1);
                        }
                        else if (p.Contains("nonce"))
                        {
                            nonce = part.Substring(part.IndexOf('=') + 2).Trim();
                            nonce = nonce.Substring(0, nonce.Length - 1);
                        }
                        else if (p.Contains("opaque"))
                        {
                            opaque = part.Substring(part.IndexOf('=') + 2).Trim();
                            opaque = opaque.Substring(0, opaque.Length - 1);
                        }
                    }
                }
            }

            // Digest response without qop: MD5(user:realm:password), MD5(method:URI), then
            // MD5(HA1:nonce:HA2), each as lowercase hex.
            string HA1 = MD5Util.getMd5Hash(string.Format("{0}:{1}:{2}", this.Username, realm, this.Password));
            string HA2 = MD5Util.getMd5Hash(string.Format("{0}:{1}", method, URI));
            string response_value = MD5Util.getMd5Hash(string.Format("{0}:{1}:{2}", HA1, nonce, HA2));
            string authstring = "{0}: Digest username=\"{1}\",realm=\"{2}\",nonce=\"{3}\",uri=\"{4}\",response=\"{5}\",algorithm=MD5,opaque=\"{6}\"\r\n";
            return string.Format(authstring, authHeaderType[authHeader], this.Username, realm, nonce, URI, response_value, opaque);
        }

        /// <summary>
        /// Takes the three characters after the first space as the status code, so "SIP/2.0 200 OK"
        /// gives 200; an empty reply or any parse failure gives 999.
        /// </summary>
        private int getStatus(string response)
        {
            if (string.IsNullOrEmpty(response))
            {
                return 999;
            }
            try
            {
                return int.Parse(response.Substring(response.IndexOf(' ') + 1, 3));
            }
            catch (Exception)
            {
                return 999;
            }
        }
    }
}
