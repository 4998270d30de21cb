using System;
using System.IO;
using System.Net;
using System.Text;

namespace ComponentOwl.EmailSubmit
{
	/// <summary>
	/// The runner's main class.
	/// </summary>
	public static class Program
	{
	    #region public members

        private static string sEmail = "";
        private static string sFirstName = "";
        private static string sProductCode = "";

        /// <summary>
        /// This module is called to submit an email address to the emailsender.
        /// </summary>
        /// <param name="args">email address</param>
        /// <returns>0 on success or 1 on error</returns>
        public static int Main(string[] args)
        {

            // Missing arguments stay as empty strings and are still submitted.
            if (args.Length > 0)
				sEmail = args[0];
            if (args.Length > 1)
                sFirstName = args[1];
            if (args.Length > 2)
                sProductCode = args[2];
            return SendEmailAdddressToComponentOwl(sEmail, sFirstName, sProductCode) ? 0 : 1;
        }

        public static bool SendEmailAdddressToComponentOwl(string sEmail, string sFirstName, string sProductCode)
        {
            // The first attempt starts at Tries 0, so it uses the proxy.
            return SendEmailAdddressToComponentOwl(sEmail, sFirstName, sProductCode, 0);
        }

        // Submit an email address
        public static bool SendEmailAdddressToComponentOwl(string sEmail, string sFirstName, string sProductCode, int Tries)
        {
            try
            {
                StringBuilder sb = new StringBuilder();

                // EscapeDataString leaves only ASCII characters, so the ASCII encoding below keeps
                // the escaped fields intact.
                sb.AppendFormat("x={0}", Uri.EscapeDataString(sEmail));
                sb.AppendFormat("&r={0}", Uri.EscapeDataString(sFirstName));
                sb.Append("&t=ComponentOwl");
                sb.AppendFormat("&e={0}", Uri.EscapeDataString(sProductCode));
                string szData = sb.ToString();
                // Create the encoding object.
                ASCIIEncoding encoding = new ASCIIEncoding();
                // Encode the data.
                byte[] data = encoding.GetBytes(szData);
                // Create the web request.
                WebRequest request = WebRequest.Create("http://submit.example/EmailSubmit/Submit");

                // Odd attempts set the proxy to null to go direct, and even attempts keep the
                // default proxy, so Tries 0 goes through the proxy, Tries 1 bypasses it, and so
                // on.
                if (Tries % 2 == 1)
                    request.Proxy = null;

                // Set the request method to POST.
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                // Set the content length for the request.
                request.ContentLength = data.Length;
                // Get the request stream.
                Stream newStream = request.GetRequestStream();
                // Write the data. The stream is closed even when the write fails.
                try
                {
                    newStream.Write(data, 0, data.Length);
                }
                finally
                {
                    newStream.Close();
                }
                // Get the response.
                WebResponse response = request.GetResponse();
                // Get a stream with the data.
                Stream stream = response.GetResponseStream();
                // Read from the stream.
                StreamReader reader = new StreamReader(stream);
                // Read to the end.
                string szResponseBody = reader.ReadToEnd();
                // Closing the reader closes the response stream; the response is closed with it.
                reader.Close();
                response.Close();
                // The reply must match this text exactly. Any other body, even with extra
                // whitespace, returns false at once without a retry.
                if (szResponseBody == "Your email address has been successfully submitted to vendor.example.")
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch(WebException)
            {
                // Only WebException is caught and retried. Any other exception leaves this method.
                System.Threading.Thread.Sleep(5000);
                // Tries runs from 0 to 20, so there are up to 21 attempts in all, each made by a
                // recursive call. The 5-second wait comes before this check, so it also happens
                // before the final false.
                if (Tries < 20)
                {
                    Tries++;
                    return SendEmailAdddressToComponentOwl(sEmail, sFirstName, sProductCode, Tries);
                }
                else
                    return false;
            }
        }

        #endregion
    }
}
