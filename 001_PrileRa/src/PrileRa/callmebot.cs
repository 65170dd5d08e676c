/*
 * Sends a WhatsApp message through the CallMeBot HTTP API, using the phone number and key given at
 * construction.
 */
using System;
using PrileRa;
using System.Net;

namespace PrileRa
{
    public class callmebot
    {
        private string _apikey { get; set; }
        private string _apiPhone { get; set; }
        public callmebot(string apikey, string apiPhone)
        {
            _apikey = apikey;
            _apiPhone= apiPhone;
        }
        public bool sendWhatsapp(string Message)
        {
            try
            {
                // Only the message is escaped, with null treated as empty text; phone and key go
                // into the query string as stored.
                string url = $"http://api.callmebot.com/whatsapp.php?phone={_apiPhone}&apikey={_apikey}&text={Uri.EscapeDataString(Message ?? "")}";
                // Create a request for the URL.
                HttpWebRequest request = (HttpWebRequest)HttpWebRequest.Create(url);
                // GetResponse throws on an error status or network failure, so reaching here
                // counts as success; failures are logged and return false.
                using (HttpWebResponse response = (HttpWebResponse)request.GetResponse())
                {
                    return true;
                }
            }
            catch (Exception ex)
            {
                logWrite.Add(EnumlogWriteType.error, ex.Message);
            }
            return false;
        }
    }
}
