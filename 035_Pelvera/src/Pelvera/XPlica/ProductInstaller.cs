/*
 * A setup action that, on commit, prepares the product's shared data folder and stamps an
 * evaluation start date into its encrypted statistics file. Install copies the "target" and
 * "appdata" setup parameters into the saved state. Commit takes the folder from the saved
 * "ProgramData" entry, or from a default under the common application data folder, grants the
 * world SID Modify rights on its contents, then loads, updates and rewrites
 * ProductStatisticsManager.dat. The statistics steps share the parsed XML through
 * _productStatisticSchema and must run in the order load, update, save. Errors in Install and
 * Commit become InstallException, while the statistics steps swallow their own.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.ComponentModel;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application;
using System.Globalization;
using System.Security;
using System.Security.Cryptography;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;

namespace Pelvera.XPlica
{
    [RunInstaller(true)]
    public class ProductInstaller : System.Configuration.Install.Installer
    {

        /// <summary>
        /// Salt for the key derivation in both Encrypt and Decrypt. Both directions must derive the
        /// same key, so changing it makes existing statistics files unreadable.
        /// </summary>
        private static byte[] _salt = System.Text.Encoding.ASCII.GetBytes("o6806642kbM7c5");
        /// <summary>
        /// Root of the decrypted statistics XML. It is null until CreateInstance loads it;
        /// UpdateEvalStartDate edits it and Save writes it back.
        /// </summary>
        private XElement _productStatisticSchema = null;
        private IContainer components = null;
        private string _startedDate = "StartedDate";
        public ProductInstaller()
        {
            InitializeComponent();
        }

        public override void Install(IDictionary stateSaver)
        {
            try
            {
                // The "appdata" value is the one stored under the "ProgramData" key that Commit
                // reads. The "target" value goes under "ProgramFiles".
                string programDataPath = Context.Parameters["target"];
                string programFilesPath = Context.Parameters["appdata"];

                try
                {
                    // A path with a single leading backslash whose root is just "\" gets a second
                    // one, so \fs01\data becomes \\fs01\data. A null parameter throws here, the
                    // exception is ignored, and null is stored in the saved state.
                    if (programFilesPath.StartsWith(@"\") && Path.IsPathRooted(programFilesPath) && Path.GetPathRoot(programFilesPath) == @"\")
                        programFilesPath = @"\" + programFilesPath;
                }
                catch
                { ;}

                stateSaver.Add("ProgramFiles",programDataPath);
                stateSaver.Add("ProgramData", programFilesPath);
            }
            catch (Exception ex)
            {
                // Only the message is kept, and the InstallException makes setup fail. The finally
                // block still runs base.Install before the exception leaves the method.
                throw new InstallException(ex.Message);
            }
            finally
            {
                base.Install(stateSaver);
            }
        }

        public override void Commit(IDictionary savedState)
        {
            try
            {
                // The default is used only when Install saved no "ProgramData" entry. A saved null
                // passes the Contains check and then fails Directory.Exists, so both steps below
                // are skipped.
                string folderPath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Dockit11x"); 
                if (savedState.Contains("ProgramData"))                    
                    folderPath=(string)savedState["ProgramData"];

                if (System.IO.Directory.Exists(folderPath))
                {
                    // Permissions are set before the statistics file is touched. An exception here
                    // skips the statistics update and fails setup, while statistics failures are
                    // swallowed inside their own methods.
                    AddDirectorySecurity(folderPath);
                    UpdateProductStatisticsManager(folderPath);
                }
            }
            catch (Exception ex)
            {
                throw new InstallException(ex.Message);
            }
            finally
            {
                base.Commit(savedState);
            }
        }

        public override void Rollback(IDictionary savedState)
        {
            base.Rollback(savedState);
        }

        public override void Uninstall(IDictionary savedState)
        {
            base.Uninstall(savedState);
        }

        /// <summary>
        /// Adds, rather than replaces, an Allow rule giving the world SID Modify rights.
        /// InheritOnly combined with container and object inheritance makes the rule apply to
        /// subfolders and files inside folderPath but not to the folder itself. Exceptions
        /// propagate to the caller.
        /// </summary>
        public void AddDirectorySecurity(string folderPath)
        {
            DirectoryInfo dInfo = new DirectoryInfo(folderPath);
            DirectorySecurity dSecurity = dInfo.GetAccessControl();

            SecurityIdentifier Everyone = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            FileSystemAccessRule rule = new FileSystemAccessRule(Everyone, FileSystemRights.Modify, InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow);

            dSecurity.AddAccessRule(rule);
            dInfo.SetAccessControl(dSecurity);
        }

        #region Private Methods

        /// <summary>
        /// Reverses Encrypt. It Base64-decodes the text and derives a 32-byte key (256 / 8) with
        /// Rfc2898DeriveBytes from the fixed password and _salt over 2 iterations. It then decrypts
        /// with Rijndael in CBC mode, using the fixed ASCII initialization vector and default
        /// padding. Bad Base64 throws FormatException and data whose padding does not check out
        /// throws CryptographicException; CreateInstance swallows both.
        /// </summary>
        private string Decrypt(string cipherText)
        {
            string clearText = string.Empty;
            string password = @"dockitsecure";
            string saltValue = @"serverengine";
            int passwordIterations = 2;
            string initVector = "2&3dk!v$99q@%d6z";
            int keySize = 256;

            // Convert strings into byte arrays.
            // Let us assume that strings only contain ASCII codes.
            // If strings include Unicode characters, use Unicode, UTF7, or UTF8 
            // encoding.
            byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);

            // Convert our ciphertext into a byte array.
            byte[] cipherTextBytes = Convert.FromBase64String(cipherText);

            // First, we must create a password, from which the key will be 
            // derived. This password will be generated from the specified 
            // passphrase and salt value. The password will be created using
            // the specified hash algorithm. Password creation can be done in
            // several iterations.
            Rfc2898DeriveBytes password1 = new Rfc2898DeriveBytes(password, _salt, passwordIterations);

            // Use the password to generate pseudo-random bytes for the encryption
            // key. Specify the size of the key in bytes (instead of bits).
            byte[] keyBytes = password1.GetBytes(keySize / 8);

            // Create uninitialized Rijndael encryption object.
            System.Security.Cryptography.RijndaelManaged symmetricKey =
                new System.Security.Cryptography.RijndaelManaged();

            // It is reasonable to set encryption mode to Cipher Block Chaining
            // (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC;

            // Generate decryptor from the existing key bytes and initialization 
            // vector. Key size will be defined based on the number of the key 
            // bytes.
            System.Security.Cryptography.ICryptoTransform decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);

            // Define memory stream which will be used to hold encrypted data.
            System.IO.MemoryStream memoryStream = new System.IO.MemoryStream(cipherTextBytes);

            // Define cryptographic stream (always use Read mode for decryption).
            using (System.Security.Cryptography.CryptoStream cryptoStream = new System.Security.Cryptography.CryptoStream(memoryStream,
                                          decryptor,
                                          System.Security.Cryptography.CryptoStreamMode.Read))
            {
                // Since at this point we don't know what the size of decrypted data
                // will be, allocate the buffer long enough to hold ciphertext;
                // plaintext is never longer than ciphertext.
                byte[] plainTextBytes = new byte[cipherTextBytes.Length];

                // Start decrypting.
                int decryptedByteCount = cryptoStream.Read(plainTextBytes,
                                                           0,
                                                           plainTextBytes.Length);

                // Close both streams.
                memoryStream.Close();
                cryptoStream.Close();

                // Convert decrypted data into a string. 
                // Let us assume that the original plaintext string was UTF8-encoded.
                clearText = System.Text.Encoding.UTF8.GetString(plainTextBytes,
                                                           0,
                                                           decryptedByteCount);
            }

            // Return decrypted string.   
            return clearText;
        }

        /// <summary>
        /// Mirror of Decrypt with the same password, salt, iteration count, key size and IV, so
        /// text encrypted here decrypts there. The result is Base64 of CBC ciphertext padded to
        /// whole 16-byte blocks: 20 bytes of UTF-8 input give 32 bytes of ciphertext, and that
        /// gives 44 Base64 characters.
        /// </summary>
        private static string Encrypt(string plainText)
        {
            string cipherText = string.Empty;


            string password = @"dockitsecure";
            string saltValue = @"serverengine";
            int passwordIterations = 2;
            string initVector = "2&3dk!v$99q@%d6z";
            int keySize = 256;

            byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
            byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);

            byte[] plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText);

            Rfc2898DeriveBytes password1 = new Rfc2898DeriveBytes(password, _salt, passwordIterations);

            byte[] keyBytes = password1.GetBytes(keySize / 8);

            System.Security.Cryptography.RijndaelManaged symmetricKey =
                new System.Security.Cryptography.RijndaelManaged();

            symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC;

            System.Security.Cryptography.ICryptoTransform encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);

            System.IO.MemoryStream memoryStream = new System.IO.MemoryStream();

            using (System.Security.Cryptography.CryptoStream cryptoStream = new System.Security.Cryptography.CryptoStream(memoryStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write))
            {
                cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);

                // Writes the last padded block into memoryStream. Without it, ToArray below would
                // miss the final block.
                cryptoStream.FlushFinalBlock();

                byte[] cipherTextBytes = memoryStream.ToArray();

                memoryStream.Close();
                cryptoStream.Close();

                cipherText = Convert.ToBase64String(cipherTextBytes);
            }

            return cipherText;
        }


        /// <summary>
        /// Loads the statistics file only if it exists. It reads the whole Base64 text, decrypts
        /// it, parses it into an XmlDocument with whitespace kept, and reparses the root element
        /// into _productStatisticSchema. Returns true only when every step succeeds. Any exception
        /// is swallowed and yields false, which stops UpdateProductStatisticsManager from rewriting
        /// the file.
        /// </summary>
        private bool CreateInstance(string folderPath)
        {
            bool isCreated=false;
            // Plain concatenation, so folderPath must have no trailing backslash;
            // UpdateProductStatisticsManager trims it first.
            string tempFilename = folderPath + @"\ProductStatisticsManager.dat";
            try
            {
                if (System.IO.File.Exists(tempFilename))
                {
                    using (System.IO.FileStream stream = System.IO.File.Open(tempFilename, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite))
                    {
                        using (System.IO.StreamReader reader = new System.IO.StreamReader(stream))
                        {
                            System.Xml.XmlDocument xDoc = new System.Xml.XmlDocument();
                            string decryptedText = string.Empty;
                            xDoc.PreserveWhitespace = true;
                            decryptedText = reader.ReadToEnd();

                            xDoc.CreateXmlDeclaration("1.0", "UTF-8", null);


                            xDoc.LoadXml(Decrypt(decryptedText));

                            _productStatisticSchema = System.Xml.Linq.XElement.Parse(xDoc.DocumentElement.OuterXml, LoadOptions.PreserveWhitespace);
                        }
                        stream.Close();
                        isCreated = true;
                    }
                }
            }
            catch (Exception ex)
            {
               
            }
            return isCreated;

        }

        /// <summary>
        /// Changes only a root that already has child elements. It sets StartedDate on the existing
        /// Eval element, or adds a new Eval element carrying that attribute. The value is today's
        /// local date in the invariant short-date pattern, month/day/four-digit year, so it reads
        /// the same under any machine culture. Errors are swallowed.
        /// </summary>
        private void UpdateEvalStartDate()
        {
            try
            {
                if (_productStatisticSchema != null && _productStatisticSchema.HasElements)
                {
                    if (_productStatisticSchema.Element("Eval") != null)
                    {
                        _productStatisticSchema.Element("Eval").SetAttributeValue(_startedDate, DateTime.Now.ToString("d", CultureInfo.InvariantCulture));
                    }
                    else
                    {
                        _productStatisticSchema.Add(new XElement("Eval", new XAttribute(_startedDate, DateTime.Now.ToString("d", CultureInfo.InvariantCulture))));
                    }
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Overwrites the file (FileMode.Create) with the Base64 ciphertext of the root's XML text,
        /// keeping the file unshared while writing. Does nothing while _productStatisticSchema is
        /// null, and swallows write errors.
        /// </summary>
        private void Save(string folderPath)
        {
            string tempFilename = folderPath + @"\ProductStatisticsManager.dat";
            if (_productStatisticSchema != null)
            {
                try
                {

                    using (System.IO.FileStream stream = System.IO.File.Open(tempFilename, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None))
                    {
                        using (System.IO.StreamWriter writeCache = new System.IO.StreamWriter(stream))
                        {
                            string encryptedString = _productStatisticSchema.ToString();
                            writeCache.Write(Encrypt(_productStatisticSchema.ToString()));
                            writeCache.Flush();
                            writeCache.Close();
                        }
                    }
                }
                catch (Exception ex)
                {
                }
            }
        }

        private void UpdateProductStatisticsManager(string ProductAppdataPath)
        {
            // Trailing backslashes are removed so the file name joins with a single one: C:\Data\
            // becomes C:\Data, and the file becomes C:\Data\ProductStatisticsManager.dat.
            ProductAppdataPath = ProductAppdataPath.TrimEnd(@"\".ToCharArray());
            if (Directory.Exists(ProductAppdataPath))
            {
                try
                {
                    // The date is updated and the file rewritten only after a successful load, so
                    // this path never creates the file.
                    if (this.CreateInstance(ProductAppdataPath))
                    {
                        UpdateEvalStartDate();
                        Save(ProductAppdataPath);
                    }
                }
                catch (Exception ex)
                {
                }
            }
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }
    }
}
