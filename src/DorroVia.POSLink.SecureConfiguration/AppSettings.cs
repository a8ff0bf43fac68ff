using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml;

namespace DorroVia.POSLink.SecureConfiguration
{
    /// <summary>
    /// The secure settings store shared by every program of the installation: one file beside
    /// this assembly holding sections of keys, as the old INI files did. The file is encrypted
    /// with the machine's data protection (LocalMachine scope), so no key is kept in the code;
    /// a hash of the store's password is kept inside the encrypted content.
    /// </summary>
    public class AppSettings : IAppSettings
    {
        const string FileName = "SecureConfiguration.scfg";
        const string RootTag = "SECURECONFIGURATION";
        const string SectionTag = "SECTION";
        const string KeyTag = "KEY";
        const string NameAttribute = "NAME";
        const string ValueAttribute = "VALUE";
        const string SaltAttribute = "SALT";
        const string PasswordHashAttribute = "PASSWORDHASH";

        XmlDocument m_document = NewDocument();
        // What this instance set, replayed over the file's current content on Save so that
        // keys other programs saved meanwhile are kept.
        readonly XmlDocument m_changes = NewDocument();
        string m_password;
        bool m_passwordChanged;
        bool m_isNew;

        public bool IsValid { get; private set; }

        public string LastErrorMessage { get; private set; }

        /// <summary>
        /// The password that protects the store; a new one is kept on the next Save.
        /// </summary>
        public string Password
        {
            get { return m_password; }
            set { m_password = value; m_passwordChanged = true; }
        }

        AppSettings()
        {
            LastErrorMessage = string.Empty;
        }

        public static string SecureConfigurationPath()
        {
            string folder = Path.GetDirectoryName(new Uri(typeof(AppSettings).Assembly.CodeBase).LocalPath);
            return Path.Combine(folder, FileName);
        }

        public static bool SecureConfigurationExists()
        {
            return File.Exists(SecureConfigurationPath());
        }

        /// <summary>
        /// A new, empty store; it is written when Save is called.
        /// </summary>
        public static AppSettings InitializeNew()
        {
            return new AppSettings { IsValid = true, m_isNew = true };
        }

        /// <summary>
        /// Opens the store with its password. Never returns null: on failure IsValid is false
        /// and LastErrorMessage says why.
        /// </summary>
        public static AppSettings Open(string password)
        {
            return Load(password, true);
        }

        /// <summary>
        /// Opens the store for the installation's own programs, without the password.
        /// </summary>
        public static AppSettings AuthorizedInternalOpen()
        {
            return Load(null, false);
        }

        static AppSettings Load(string password, bool checkPassword)
        {
            var settings = new AppSettings();
            try
            {
                XmlDocument document = ReadStore();
                if (checkPassword && !PasswordMatches(document.DocumentElement, password))
                {
                    settings.LastErrorMessage = "Invalid Password";
                    return settings;
                }
                settings.m_document = document;
                settings.m_password = password;
                settings.IsValid = true;
            }
            catch (Exception ex)
            {
                settings.LastErrorMessage = ex.Message;
            }
            return settings;
        }

        /// <summary>
        /// The key's value, or "" when the section or key is missing.
        /// </summary>
        public string GetValue(string section, string key)
        {
            XmlElement sectionElement = Find(m_document.DocumentElement, SectionTag, section, false);
            XmlElement keyElement = sectionElement == null ? null : Find(sectionElement, KeyTag, key, false);
            return keyElement == null ? string.Empty : keyElement.GetAttribute(ValueAttribute);
        }

        public int GetInt32(string section, string key, int defaultValue = 0)
        {
            int value;
            return int.TryParse(GetValue(section, key).Trim(), out value) ? value : defaultValue;
        }

        /// <summary>
        /// TRUE or FALSE in any case; anything else gives the default.
        /// </summary>
        public bool GetBoolValue(string section, string key, bool defaultValue = false)
        {
            bool value;
            return bool.TryParse(GetValue(section, key).Trim(), out value) ? value : defaultValue;
        }

        public void SetValue(string section, string key, string value)
        {
            Put(m_document, section, key, value);
            Put(m_changes, section, key, value);
        }

        /// <summary>
        /// Writes this instance's changes over the store's current content.
        /// </summary>
        public bool Save()
        {
            // An instance that did not open (a wrong password) writes nothing.
            if (!IsValid)
                return false;
            try
            {
                XmlDocument document = m_isNew ? NewDocument() : ReadStore();
                foreach (XmlElement section in m_changes.DocumentElement.ChildNodes)
                    foreach (XmlElement key in section.ChildNodes)
                        Put(document, section.GetAttribute(NameAttribute), key.GetAttribute(NameAttribute), key.GetAttribute(ValueAttribute));
                if (m_isNew || m_passwordChanged)
                    SetPasswordHash(document.DocumentElement, m_password);

                byte[] content = Encoding.UTF8.GetBytes(document.OuterXml);
                File.WriteAllBytes(SecureConfigurationPath(), ProtectedData.Protect(content, null, DataProtectionScope.LocalMachine));

                m_document = document;
                m_changes.DocumentElement.RemoveAll();
                m_isNew = false;
                m_passwordChanged = false;
                return true;
            }
            catch (Exception ex)
            {
                LastErrorMessage = ex.Message;
                return false;
            }
        }

        static XmlDocument NewDocument()
        {
            var document = new XmlDocument();
            document.AppendChild(document.CreateElement(RootTag));
            return document;
        }

        static XmlDocument ReadStore()
        {
            string path = SecureConfigurationPath();
            if (!File.Exists(path))
                throw new FileNotFoundException("Secure Configuration Not Found: " + path, path);
            byte[] content = ProtectedData.Unprotect(File.ReadAllBytes(path), null, DataProtectionScope.LocalMachine);
            var document = new XmlDocument { XmlResolver = null };
            document.LoadXml(Encoding.UTF8.GetString(content));
            if (document.DocumentElement.Name != RootTag)
                throw new InvalidDataException("Secure Configuration Is Not Readable: " + path);
            return document;
        }

        static void Put(XmlDocument document, string section, string key, string value)
        {
            XmlElement sectionElement = Find(document.DocumentElement, SectionTag, section, true);
            Find(sectionElement, KeyTag, key, true).SetAttribute(ValueAttribute, value ?? string.Empty);
        }

        // Section and key names are matched in any case, as in the INI files.
        static XmlElement Find(XmlElement parent, string tag, string name, bool create)
        {
            foreach (XmlNode node in parent.ChildNodes)
            {
                var element = node as XmlElement;
                if (element != null && element.Name == tag &&
                    string.Equals(element.GetAttribute(NameAttribute), name, StringComparison.OrdinalIgnoreCase))
                    return element;
            }
            if (!create)
                return null;
            XmlElement created = parent.OwnerDocument.CreateElement(tag);
            created.SetAttribute(NameAttribute, name);
            parent.AppendChild(created);
            return created;
        }

        static void SetPasswordHash(XmlElement root, string password)
        {
            var salt = new byte[16];
            using (var random = RandomNumberGenerator.Create())
                random.GetBytes(salt);
            root.SetAttribute(SaltAttribute, Convert.ToBase64String(salt));
            root.SetAttribute(PasswordHashAttribute, Convert.ToBase64String(HashPassword(password, salt)));
        }

        static bool PasswordMatches(XmlElement root, string password)
        {
            byte[] salt = Convert.FromBase64String(root.GetAttribute(SaltAttribute));
            return root.GetAttribute(PasswordHashAttribute) == Convert.ToBase64String(HashPassword(password, salt));
        }

        static byte[] HashPassword(string password, byte[] salt)
        {
            using (var derive = new Rfc2898DeriveBytes(password ?? string.Empty, salt, 10000))
                return derive.GetBytes(32);
        }
    }
}
