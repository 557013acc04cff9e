/*
 * An installer marked with RunInstaller that records two paths during Install and uses one of them
 * during Commit. Install reads the target and appdata parameters from the install context, adjusts
 * the appdata path and stores both in the saved state. Commit reads the stored data path back, or
 * uses a fixed folder under the common application data directory, and widens that folder's access
 * rules. Rollback and Uninstall only call the base class.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Configuration.Install;
using System.Collections;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace App.Serialization
{
    [System.ComponentModel.RunInstaller(true)]
    public class ProfileInstaller : Installer
    {
        private System.ComponentModel.IContainer components;

        public ProfileInstaller()
        {
            InitializeComponent();
        }

        public override void Install(IDictionary stateSaver)
        {
            try
            {
                string target = Context.Parameters["target"];
                string tar_appData = Context.Parameters["appdata"];
                try
                {
                    // A path with one leading backslash and root "\" gets a second backslash, so
                    // "\server\share" becomes "\\server\share". An existing UNC path has a longer
                    // root and is left alone. A null appdata parameter throws here, and the empty
                    // catch keeps the value unchanged.
                    if (tar_appData.StartsWith("\\") && Path.IsPathRooted(tar_appData) && Path.GetPathRoot(tar_appData) == "\\")
                    {
                        tar_appData = "\\" + tar_appData;
                    }
                }
                catch
                {
                }
                // Add throws if the key is already in stateSaver. Any failure is rethrown as
                // InstallException, and the finally still runs base.Install for nested installers.
                stateSaver.Add("ProgramFiles", target);
                stateSaver.Add("ProgramData", tar_appData);
            }
            catch (Exception ex)
            {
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
                // This default is used only when the saved state has no ProgramData key. If a null
                // value was saved, Directory.Exists returns false and nothing is changed.
                string progData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "XPlica6x");
                if (savedState.Contains("ProgramData"))
                {
                    progData = (string)savedState["ProgramData"];
                }
                if (Directory.Exists(progData))
                {
                    GrantEveryoneAccess(progData);
                }
            }
            catch (Exception ex)
            {
                throw new InstallException(ex.Message);
            }
            finally
            {
                // base.Commit runs even when granting access fails; that failure then surfaces as
                // InstallException.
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

        public void GrantEveryoneAccess(string file)
        {
            DirectoryInfo dInfo = new DirectoryInfo(file);
            DirectorySecurity dSecurity = dInfo.GetAccessControl();

            // Grants Modify rights to the Everyone SID. With InheritOnly and both inherit flags,
            // the rule applies to subfolders and files inside the directory but not to the
            // directory itself.
            FileSystemAccessRule fpRule = new FileSystemAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null),
                FileSystemRights.Modify,
                InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                PropagationFlags.InheritOnly,
                AccessControlType.Allow);
            // The rule is added to the rules read by GetAccessControl, and nothing changes on disk
            // until SetAccessControl writes them back.
            dSecurity.AddAccessRule(fpRule);
            dInfo.SetAccessControl(dSecurity);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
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
