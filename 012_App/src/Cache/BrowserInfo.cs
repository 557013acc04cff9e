using System;
using Microsoft.Win32;

namespace Cache
{
    public static class BrowserInfo
    {
        #region Variables
        /// <summary>
        /// Creating the Lazy here defers the registry read until UserAgent is first accessed, and
        /// then it runs only once.
        /// </summary>
        static BrowserInfo()
        {
            userAgent = new System.Lazy<string>(LazyLoader.Instance.Load);
        }
        private static System.Lazy<string> userAgent;
        #endregion

        #region public Methods
        /// <summary>
        /// Get Version Flag read from the registry
        /// </summary>
        public static string UserAgent { get { return userAgent.Value; } }
        #endregion

        #region Private Methods
        /// <summary>
        /// Never throws: any failure, including a missing key or value, is logged and the default
        /// flag is returned.
        /// </summary>
        private static string ReadVersionFlag()
        {
            string version = a.au.Η();
            try
            {
                // Picks a different key path for 64-bit and 32-bit processes.
                string keyPath = System.Environment.Is64BitProcess ? a.au.Ι() : a.au.Θ();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(a.au.Κ(), a.au.Λ(), keyPath);
                //Open Registry
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(keyPath))
                {
                    string value = key.GetValue(a.au.Μ()).ToString();
                    if (string.Equals(value, a.au.Ξ(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        version = a.au.Η();
                    }
                    else if (string.Equals(value, a.au.Ο(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        version = a.au.Π();
                    }
                    else if (value.Length > 10)
                    {
                        // Values that match neither known string yield the single character at
                        // index 10, so only values longer than 10 characters change the result.
                        version = value.Substring(10, 1);
                    }
                }
            }
            catch (Exception ex)
            {
                version = a.au.Η();
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(a.au.lm(), a.au.lp(), ex.Message);
            }
            return version;
        }
        #endregion

        [Serializable]
        private sealed class LazyLoader
        {
            /// <summary>
            /// Single shared instance whose Load method serves as the Lazy factory.
            /// </summary>
            public static readonly LazyLoader Instance = new LazyLoader();

            internal string Load()
            {
                return ReadVersionFlag();
            }
        }
    }
}
