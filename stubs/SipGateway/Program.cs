// Stand-in for a SIP gateway (a device, not rebuilt): a UDP server on a loopback port that answers
// OPTIONS for its one user with a 401 digest challenge, then 200 when the Authorization's MD5
// digest matches its user and password, 401 again when it doesn't, and 404 for any other user.
// Usage: SipGateway.exe port user password
using System;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;

class Program
{
    const string Realm = "sipgateway";

    static void Main(string[] args)
    {
        int port = int.Parse(args[0]);
        string user = args[1], password = args[2];
        using (var server = new UdpClient(new IPEndPoint(IPAddress.Loopback, port)))
        {
            Console.WriteLine("Listening on 127.0.0.1:{0}", port);
            while (true)
            {
                var client = new IPEndPoint(IPAddress.Any, 0);
                string request = Encoding.ASCII.GetString(server.Receive(ref client));
                string reply = Answer(request, user, password);
                Console.WriteLine(reply.Substring(0, reply.IndexOf('\r')));
                byte[] bytes = Encoding.ASCII.GetBytes(reply);
                server.Send(bytes, bytes.Length, client);
            }
        }
    }

    static string Answer(string request, string user, string password)
    {
        var uri = Regex.Match(request, @"^OPTIONS sip:([^ ]+) SIP/2.0");
        if (!uri.Success)
            return Reply(request, "400 Bad Request", "");
        if (!uri.Groups[1].Value.StartsWith(user + "@"))
            return Reply(request, "404 Not Found", "");

        var auth = Regex.Match(request, @"^Authorization: Digest (.*)$", RegexOptions.Multiline);
        if (auth.Success)
        {
            string Field(string name) => Regex.Match(auth.Groups[1].Value, name + "=\"([^\"]*)\"").Groups[1].Value;
            string ha1 = Md5(string.Format("{0}:{1}:{2}", user, Realm, password));
            string ha2 = Md5("OPTIONS:" + Field("uri"));
            if (Field("username") == user && Field("response") == Md5(ha1 + ":" + Field("nonce") + ":" + ha2))
                return Reply(request, "200 OK", "");
        }
        string challenge = string.Format("WWW-Authenticate: Digest realm=\"{0}\",nonce=\"{1}\",opaque=\"{2}\",algorithm=MD5\r\n", Realm, Guid.NewGuid().ToString("N"), Guid.NewGuid().ToString("N"));
        return Reply(request, "401 Unauthorized", challenge);
    }

    /// <summary>
    /// A response that carries the request's Via, From, To, Call-ID and CSeq headers back.
    /// </summary>
    static string Reply(string request, string status, string extraHeaders)
    {
        var sb = new StringBuilder("SIP/2.0 " + status + "\r\n");
        foreach (Match header in Regex.Matches(request, @"^(Via|From|To|Call-ID|CSeq):.*\r$", RegexOptions.Multiline))
            sb.Append(header.Value).Append('\n');
        return sb.Append(extraHeaders).Append("Content-Length: 0\r\n\r\n").ToString();
    }

    static string Md5(string text)
    {
        using (var md5 = MD5.Create())
            return BitConverter.ToString(md5.ComputeHash(Encoding.ASCII.GetBytes(text))).Replace("-", "").ToLowerInvariant();
    }
}
