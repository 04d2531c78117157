/*
 * Checks AddInManager.VersionValidation without a real host. A RealProxy implements IZBaseApp and
 * answers only the version getter, and AddinHost.Set writes it into the private m_IronCADApp field
 * before the call. The outcome is read back from the private m_SupportVersion field by reflection.
 * The per-version registry key under the current user holds the last run time and is deleted
 * before and after each case, so runs cannot affect one another.
 */
using System;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using IcParaflex.Addin;
using interop.ValvaVik;
using Microsoft.Win32;
using Xunit;

namespace IcParaflex.Tests
{
    public class VersionValidationTests
    {
        /// <summary>
        /// With today's clock every host version is refused: 23 and 26 are unsupported (4), 24 is
        /// past 2023-09-30 (2), 25 past 2024-09-30 (3), and a version that does not parse gives 5
        /// and returns 0. Each refusal shows the stop message with its code, and the run is
        /// recorded in the registry.
        /// </summary>
        [Theory]
        [InlineData("23", 23, 4)]
        [InlineData("24", 24, 2)]
        [InlineData("25.0", 25, 3)]
        [InlineData("26", 26, 4)]
        [InlineData("V25", 0, 5)]
        public void EveryVersionIsRefusedWithItsCode(string version, int parsed, int code)
        {
            using (var host = new AddinHost())
            {
                // A record left by an earlier run could trigger the clock check, so deleting it
                // first makes the result depend only on the version; for the unparsable case
                // parsed is 0, and the key for version 0 is the one cleared.
                DeleteRecord(parsed);
                AddInManager addin = host.Connect(false);
                AddinHost.Set(addin, "m_IronCADApp", Version(version));

                Assert.Equal(parsed, addin.VersionValidation());

                Assert.Equal(code, GetSupportVersion(addin));
                Assert.Contains(host.Dialogs, d => d.Contains("(code " + code + ")"));
                if (parsed > 0)
                {
                    // The stored value is a UTC FILETIME written during the call, so it must be
                    // later than one minute before now.
                    Assert.True((long)Registry.GetValue(string.Format(AddinHost.VersionKey, parsed), "Version", 0L) > DateTime.UtcNow.AddMinutes(-1).ToFileTimeUtc());
                }

                DeleteRecord(parsed);
            }
        }

        /// <summary>A stored last run later than now (the clock was set back) gives 1 and is kept.</summary>
        [Fact]
        public void ClockSetBackIsRefused()
        {
            using (var host = new AddinHost())
            {
                // A time two days ahead counts as a last run later than now, which is the
                // condition for code 1.
                long later = DateTime.UtcNow.AddDays(2).ToFileTimeUtc();
                Registry.SetValue(string.Format(AddinHost.VersionKey, 25), "Version", later, RegistryValueKind.QWord);
                AddInManager addin = host.Connect(false);
                AddinHost.Set(addin, "m_IronCADApp", Version("25"));

                addin.VersionValidation();

                Assert.Equal(1, GetSupportVersion(addin));
                // The stored value must be unchanged, because a run refused with code 1 leaves the
                // later time in place.
                Assert.Equal(later, (long)Registry.GetValue(string.Format(AddinHost.VersionKey, 25), "Version", 0L));
                DeleteRecord(25);
            }
        }

        /// <summary>
        /// Reads the private field by reflection; the cast to int fails if the field's type
        /// changes.
        /// </summary>
        private static int GetSupportVersion(AddInManager addin) =>
            (int)typeof(AddInManager).GetField("m_SupportVersion", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(addin);

        private static void DeleteRecord(int version) =>
            Registry.CurrentUser.DeleteSubKeyTree(string.Format(@"SOFTWARE\IronCAD\IRONCAD {0}.0\Applications\Paraflex", version), false);

        /// <summary>A host application that reports only its version.</summary>
        private static IZBaseApp Version(string version) => (IZBaseApp)new VersionOnly(version).GetTransparentProxy();

        private sealed class VersionOnly : RealProxy
        {
            private readonly string version;

            public VersionOnly(string version) : base(typeof(IZBaseApp)) { this.version = version; }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                // Any other member call throws, so a test fails if VersionValidation starts using
                // more of the application.
                if (call.MethodName != "get_ApplicationVersion")
                {
                    throw new NotSupportedException(call.MethodName);
                }

                // Returns the version string as the getter's result, with no out arguments.
                return new ReturnMessage(version, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
