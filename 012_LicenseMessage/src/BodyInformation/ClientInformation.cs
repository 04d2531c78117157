/*
 * Holds one client's host, user, address, application and logon time as strings, and converts
 * itself to and from XML text through Serializer using ASCII both ways. LoggedOnTime is kept as a
 * plain string, so no date parsing happens here.
 */
using System;
using System.Text;

namespace License.Message.BodyInformation
{
    using License.Message.IO;
    using System;

    [Serializable]
    public class ClientInformation
    {
        public ClientInformation()
        {

        }

        public ClientInformation(string host, string user, string address, string application, string loggedontime)
        {
            Host = host;
            User = user;
            Address = address;
            Application = application;
            LoggedOnTime = loggedontime;
        }
        public string Host { get; set; }
        public string User { get; set; }
        public string Address { get; set; }
        public string Application { get; set; }
        public string LoggedOnTime { get; set; }

        public override string ToString()
        {
            return Serializer.Save<ClientInformation>(this, System.Text.Encoding.ASCII);
        }

        /// <summary>
        /// Parses XML produced by ToString into a temporary instance and copies its five properties
        /// onto this one. Null, empty or whitespace input leaves the current values untouched, and
        /// so does text that fails to parse, because Load throws before any property is assigned.
        /// </summary>
        public void FromString(string value)
        {
            try
            {

                if (!string.IsNullOrWhiteSpace(value))
                {
                    ClientInformation result = Serializer.Load<ClientInformation>(value);
                    this.User = result.User;
                    this.Host = result.Host;
                    this.Address = result.Address;
                    this.Application = result.Application;
                    this.LoggedOnTime = result.LoggedOnTime;
                }
            }
            catch (Exception exc)
            {

            }
            return;

        }
    }


}
