/*
 * Tests the text forms of the licence messaging types. Message carries a header and a string body,
 * and client lists and client status each turn into text with ToString and back with FromString. A
 * body is built from one type's text and parsed a second time by the receiver. Serializer writes
 * and reads the same objects as XML files. The cases cover round trips, appending and merging on
 * FromString, cutting the body after a licence part list, and bad input.
 */
using System;
using System.IO;
using System.Linq;
using License.Message;
using License.Message.BodyInformation;
using License.Message.Enumeration;
using License.Message.IO;
using Xunit;

namespace LicenseMessage.Tests
{
    public class MessageTests
    {
        private static ClientsInformation TwoClients()
        {
            var clients = new ClientsInformation();
            clients.Add(new ClientInformation("ws-01", "anna", "192.0.2.11", "CALRONIA_PRO", "2024-05-02 08:15"));
            clients.Add(new ClientInformation("ws-02", "bram", "192.0.2.12", "ICTOOLBOX", "2024-05-02 08:40"));
            return clients;
        }

        [Fact]
        public void Message_ToStringAndFromString_RoundTripHeaderAndClientListBody()
        {
            var message = new Message();
            message.Header.From = "CalroniaLicenseManager";
            message.Header.Command = Command.ClientStatusInformation;
            message.Header.ExtraInformation = 7;
            // The body is another object's text, so the receiver must parse it again with
            // ClientsInformation.FromString.
            message.Body = TwoClients().ToString();

            var received = new Message();
            received.FromString(message.ToString());

            Assert.Equal("CalroniaLicenseManager", received.Header.From);
            Assert.Equal(Command.ClientStatusInformation, received.Header.Command);
            Assert.Equal(7, received.Header.ExtraInformation);
            var clients = new ClientsInformation();
            clients.FromString(received.Body);
            Assert.Equal(new[] { "ws-01", "ws-02" }, clients.Select(c => c.Host));
        }

        [Fact]
        public void Serializer_SavesToAFileAndLoadsItBack()
        {
            // A unique name in the temp folder keeps parallel runs apart, and finally deletes the
            // file even when an assert fails.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml");
            try
            {
                Serializer.Save(TwoClients(), file);
                ClientsInformation loaded = Serializer.Load<ClientsInformation>(new FileInfo(file));

                Assert.Equal(2, loaded.Count);
                Assert.Equal(new[] { "bram", "192.0.2.12", "ICTOOLBOX", "2024-05-02 08:40" },
                             new[] { loaded[1].User, loaded[1].Address, loaded[1].Application, loaded[1].LoggedOnTime });
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void ClientList_FromString_AppendsToWhatItHolds()
        {
            ClientsInformation clients = TwoClients();

            // FromString does not clear the list first, so two items plus two parsed items give
            // four, in order.
            clients.FromString(TwoClients().ToString());

            Assert.Equal(new[] { "ws-01", "ws-02", "ws-01", "ws-02" }, clients.Select(c => c.Host));
        }

        [Fact]
        public void Message_FromString_CutsTheBodyAfterTheLicencePartList()
        {
            var message = new Message();
            message.Header.Command = Command.LicenseInformation;
            message.Body = "<ArrayOfLicensePart><LicensePart /></ArrayOfLicensePart>";
            // Extra text is spliced in just before the closing Body tag, and the receiver must
            // still return only the list element.
            string text = message.ToString().Replace("</Body>", "trailing text</Body>");

            var received = new Message();
            received.FromString(text);

            Assert.Equal(Command.LicenseInformation, received.Header.Command);
            Assert.Equal("<ArrayOfLicensePart><LicensePart /></ArrayOfLicensePart>", received.Body);
        }

        [Fact]
        public void Message_FromString_OfBadTextResetsTheHeaderAndKeepsTheErrorInTheBody()
        {
            var message = new Message();
            message.Header.Command = Command.Bye;

            // Cut-off XML fails to parse; instead of throwing, FromString resets the header to
            // Unknown and stores the exception text in Body.
            message.FromString("<Message><Header>");

            Assert.Equal(Command.Unknown, message.Header.Command);
            Assert.Contains("InvalidOperationException", message.Body);
        }

        [Fact]
        public void ClientStatus_BoundsOnlyWidenAndEachPairKeepsItsOwnSamples()
        {
            var status = new ClientStatus();
            status.UpdateMinMax(5);
            status.UpdateMinMax(3);
            status.UpdateMinMax(4);
            // The setters only widen the bounds: 1 is not above 5 and 9 is not below 3, so both
            // keep the sampled values. The distinct pair has no samples and keeps its start
            // values.
            status.MaxSessionClientCount = 1;
            status.MinSessionClientCount = 9;

            Assert.Equal(3, status.MinSessionClientCount);
            Assert.Equal(5, status.MaxSessionClientCount);
            Assert.Equal(int.MaxValue, status.MinSessionClientCountDistinct);
            Assert.Equal(int.MinValue, status.MaxSessionClientCountDistinct);
        }

        [Fact]
        public void ClientStatus_FromString_MergesTheWiderBounds()
        {
            var sent = new ClientStatus();
            sent.UpdateMinMax(2);
            sent.UpdateMinMax(6);
            sent.UpdateMinMaxDistinct(4);
            var status = new ClientStatus();
            status.UpdateMinMax(3);
            status.UpdateMinMax(8);

            // The merge takes the lower minimum (2 of 2 and 3) and the higher maximum (8 of 6 and
            // 8). The distinct pair comes only from sent, so both of its values are 4.
            status.FromString(sent.ToString());

            Assert.Equal(new[] { 2, 8, 4, 4 }, new[] { status.MinSessionClientCount, status.MaxSessionClientCount,
                                                       status.MinSessionClientCountDistinct, status.MaxSessionClientCountDistinct });
        }
    }
}
