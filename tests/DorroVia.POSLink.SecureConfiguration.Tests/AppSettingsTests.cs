/*
 * Checks the password-protected settings store: creating it, opening it with the right or wrong
 * password or through AuthorizedInternalOpen, saving from two open instances, changing the
 * password, reading typed values with defaults, and opening when the file is gone. NewStore
 * rewrites the store at the start of each test with SITEID 1042 under the given password, so those
 * tests start from the same content.
 */
using System.IO;
using Xunit;

namespace DorroVia.POSLink.SecureConfiguration.Tests
{
    // The store is the file beside the dll in this test's output folder; the tests of this
    // class run one after another and each starts with a new store.
    public class AppSettingsTests
    {
        static void NewStore(string password)
        {
            AppSettings settings = AppSettings.InitializeNew();
            settings.Password = password;
            settings.SetValue("GENERAL", "SITEID", "1042");
            Assert.True(settings.Save(), settings.LastErrorMessage);
        }

        [Fact]
        public void NewStoreOpensWithItsPasswordAndNotWithAnother()
        {
            NewStore("secret");
            Assert.True(AppSettings.SecureConfigurationExists());

            AppSettings opened = AppSettings.Open("secret");
            Assert.True(opened.IsValid, opened.LastErrorMessage);
            Assert.Equal("1042", opened.GetValue("GENERAL", "SITEID"));

            AppSettings wrong = AppSettings.Open("guess");
            Assert.False(wrong.IsValid);
            Assert.NotEmpty(wrong.LastErrorMessage);
            // The wrong-password instance reads the value as "", and its Save fails, leaving the
            // stored 1042 in place.
            Assert.Equal("", wrong.GetValue("GENERAL", "SITEID"));
            wrong.SetValue("GENERAL", "SITEID", "9999");
            Assert.False(wrong.Save());
            Assert.Equal("1042", AppSettings.Open("secret").GetValue("GENERAL", "SITEID"));
        }

        [Fact]
        public void SavesKeepWhatOtherSaversWroteAndThePassword()
        {
            NewStore("secret");
            // AuthorizedInternalOpen needs no password; both instances are opened before either
            // saves, so neither has seen the other's change.
            AppSettings program = AppSettings.AuthorizedInternalOpen();
            AppSettings editor = AppSettings.Open("secret");
            Assert.True(program.IsValid, program.LastErrorMessage);

            program.SetValue("POSORDERBRIDGE", "VERSION", "1.2.3");
            Assert.True(program.Save(), program.LastErrorMessage);
            editor.SetValue("HTTP", "HTTPCHECKINT", "45");
            // The editor's save must keep the program's VERSION, written after the editor opened,
            // and the SITEID, and the store must still open with "secret" although the program
            // never gave it.
            Assert.True(editor.Save(), editor.LastErrorMessage);

            AppSettings reread = AppSettings.Open("secret");
            Assert.True(reread.IsValid, reread.LastErrorMessage);
            Assert.Equal("1042", reread.GetValue("GENERAL", "SITEID"));
            Assert.Equal("1.2.3", reread.GetValue("POSORDERBRIDGE", "VERSION"));
            Assert.Equal(45, reread.GetInt32("HTTP", "HTTPCHECKINT", 30));
        }

        [Fact]
        public void ChangedPasswordReplacesTheOldOne()
        {
            NewStore("secret");
            AppSettings settings = AppSettings.Open("secret");
            settings.Password = "newer";
            // Saving with a new Password protects the store under it, so the old password no
            // longer opens it.
            Assert.True(settings.Save(), settings.LastErrorMessage);

            Assert.False(AppSettings.Open("secret").IsValid);
            Assert.Equal("1042", AppSettings.Open("newer").GetValue("GENERAL", "SITEID"));
        }

        [Fact]
        public void MissingOrUnreadableValuesGiveTheDefaults()
        {
            NewStore("secret");
            AppSettings settings = AppSettings.AuthorizedInternalOpen();
            settings.SetValue("INSTORESERVICES", "INSTORESERVICESENABLED", "True");
            settings.SetValue("GENERAL", "MINIMIZE", "FALSE");
            settings.SetValue("GENERAL", "USEHTTP", "yes");
            // These values are set but not saved; the reads below come from this instance.
            settings.SetValue("GENERAL", "DEBUGLEVEL", "high");

            Assert.Equal("", settings.GetValue("GENERAL", "FTPUSER"));
            Assert.Equal(0, settings.GetInt32("LTT", "P1"));
            Assert.Equal(8047, settings.GetInt32("INSTORESERVICES", "SERVICETCPPORT", 8047));
            // "high" does not parse as an integer, so the default 25 is returned; GetInt32 without
            // a default gives 0 for a missing key.
            Assert.Equal(25, settings.GetInt32("GENERAL", "DEBUGLEVEL", 25));
            Assert.True(settings.GetBoolValue("INSTORESERVICES", "INSTORESERVICESENABLED", false));
            // "True" and "FALSE" both parse whatever their case, while "yes" does not and yields
            // the default true.
            Assert.False(settings.GetBoolValue("GENERAL", "MINIMIZE", true));
            Assert.True(settings.GetBoolValue("GENERAL", "USEHTTP", true));
            Assert.False(settings.GetBoolValue("GENERAL", "USEFILE", false));
        }

        [Fact]
        public void MissingStoreOpensInvalidWithTheReason()
        {
            File.Delete(AppSettings.SecureConfigurationPath());
            Assert.False(AppSettings.SecureConfigurationExists());

            AppSettings settings = AppSettings.AuthorizedInternalOpen();
            Assert.False(settings.IsValid);
            // The failure reason names the path of the missing file.
            Assert.Contains(AppSettings.SecureConfigurationPath(), settings.LastErrorMessage);
        }
    }
}
