/*
 * A list of ClientInformation entries that serializes itself as one XML collection through
 * Serializer, using ASCII.
 */
namespace License.Message.BodyInformation
{
    using License.Message.IO;
    using System;
    using System.Collections.Generic;

    [Serializable]
    public class ClientsInformation : List<ClientInformation>
    {
        private List<ClientInformation> information = new List<ClientInformation>();

        public override string ToString()
        {
            return Serializer.Save<ClientsInformation>(this, System.Text.Encoding.ASCII);
        }

        /// <summary>
        /// Appends the entries loaded from value to whatever the list already holds, without
        /// clearing it first, so calling this twice with the same text duplicates every client.
        /// Empty or unparsable input adds nothing.
        /// </summary>
        public void FromString(string value)
        {
            try
            {

                if (!string.IsNullOrWhiteSpace(value))
                {
                    ClientsInformation result = Serializer.Load<ClientsInformation>(value);
                    foreach (var client in result)
                    {
                        this.Add(client);
                    }
                }
            }
            catch (Exception exc)
            {

            }
            return;

        }
    }

}
