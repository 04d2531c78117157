using License.Message.IO;
using System;
using System.Xml.Serialization;

namespace License.Message
{
    public class Header
    {
        /// <summary>
        /// A String that Specify the application sending the request. This could be empty.
        /// </summary>
        public string From { get; set; }

        /// <summary>
        /// An Enumeration that specify the command send to the calronia license server
        /// </summary>
        /// <see cref="Enumeration.Command"/>
        public Enumeration.Command Command { get; set; }


        /// <summary>
        /// an integer, used as spare
        /// </summary>
        public int ExtraInformation { get; set; }
    }

    [Serializable]
    public class Message : IDisposable
    {
        /// <summary>
        /// used for spare, not used yet.
        /// </summary>
        public const char Separator = '|';

        /// <summary>
        /// The Header of the message
        /// </summary>
        /// <see cref="Header"/>
        public Header Header { get; set; }

        /// <summary>
        /// The Body contains the license or list of licenses
        /// </summary>
        public String Body { get; set; }

        #region Constructor
        public Message()
        {
            // Starts with an empty header and body so a new message serializes without null
            // elements.
            this.Header = new Header();
            this.Body = string.Empty;
        }
        #endregion

        #region ToString, FromString
        /// <summary>
        /// Serializes Message to the XML format and returns the result as a string
        /// </summary>
        /// <returns>Returns Class property value as a string in the XML format.</returns>
        public override string ToString()
        {
            // The XML is produced as bytes and decoded as ASCII, so any non-ASCII character in the
            // header or body does not come back unchanged.
            return Serializer.Save<Message>(this, System.Text.Encoding.ASCII);
        }

        /// <summary>
        /// Serializes some string to Message
        /// </summary>
        /// <param name="value">A string in the XML format.</param>
        public void FromString(string value)
        {

            // Resets both parts first, so a failed or empty parse never leaves values from an
            // earlier message.
            Header = new Header();
            Body = string.Empty;
            try
            {
                // Dirty hack, but program must run.
                int s1 = value.IndexOf("/ArrayOfLicensePart");
                // Only when the marker appears after position 0: the text is cut a fixed 23
                // characters past the marker's start, and the closing Body and Message tags are
                // added back. Anything after that point in the input is dropped.
                if (s1 > 0)
                {
                    value = value.Substring(0, s1 + 23);
                    value += "</Body></Message>";
                }

                Console.WriteLine(value.Trim());
                // Whitespace-only input leaves the message with an empty header and body instead
                // of throwing.
                if (!string.IsNullOrWhiteSpace(value.Trim()))
                {
                    // The same ASCII encoding as ToString, so text produced by ToString parses
                    // back here.
                    Message result = Serializer.Load<Message>(value.Trim(), System.Text.Encoding.ASCII);
                    Header = result.Header;
                    Body = result.Body;
                }
            }
            catch (Exception exc)
            {
                Console.WriteLine(exc.Message);
                this.Body = exc.ToString();

            }

        }
        #endregion

        #region IDisposeable
        private bool disposedValue = false;
        public void Dispose()
        {

            Dispose(true);

        }
        /// <summary>
        /// Only the header is released. Body stays readable after Dispose.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    this.Header = null;
                    
                }
                
            }
            // Set on every call, so a second Dispose does nothing further.
            this.disposedValue = true;
        }
        #endregion

    }
}
