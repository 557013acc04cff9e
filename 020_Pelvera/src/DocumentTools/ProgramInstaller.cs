/*
 * An installer step that records the "target" and "appdata" setup parameters in the saved install
 * state during Install. At Commit it adds an access rule to the application data directory. Commit
 * reads the "ProgramData" entry that Install wrote and falls back to a fixed folder under the
 * common application data path when that entry is absent. Errors in either step are rethrown as
 * InstallException carrying only the original message.
 */
using System;
using System.IO;
using System.Configuration.Install;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using Microsoft.Win32;
using System.Security.Principal;
using System.Security.AccessControl;
using System.Security.Permissions;

namespace DocumentTools
{
    [RunInstaller(true)]
    public class ProgramInstaller : System.Configuration.Install.Installer
    {
        private System.ComponentModel.IContainer components;
        public ProgramInstaller()
        {
            InitializeComponent();
        }

        public override void Install(IDictionary stateSaver) 
        {
            try
            {
                // These values come from the setup parameters; a missing key yields null, and that
                // null is still stored.
                String programfiles = Context.Parameters["target"];
                String programdata = Context.Parameters["appdata"];
                // IDictionary.Add throws if the key already exists, and that error surfaces as an
                // InstallException.
                stateSaver.Add("ProgramFiles", programfiles);
                stateSaver.Add("ProgramData", programdata);
            }
            catch (Exception e)
            {
                throw new InstallException(e.Message);

            }
            finally 
            {
                // Because this runs in finally, the base install step still runs when saving state
                // failed, and it runs before the exception propagates.
                base.Install(stateSaver);
            }
        }

        public override void Commit(IDictionary savedState)
        {
            try
            {
                String appDir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Pelvera\\DocKIT\\8x");
                if (savedState.Contains("ProgramData"))
                {
                    appDir = (string)savedState["ProgramData"];
                }
                // A directory that does not exist, including a null path, is skipped without
                // error.
                if (Directory.Exists(appDir))
                {
                    RestrictDirectoryAccess(appDir);
                }
            }
            catch (Exception e)
            {
                throw new InstallException(e.Message);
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

       
        public void RestrictDirectoryAccess(String directoryPath)
        {
            DirectoryInfo DInfo = new DirectoryInfo(directoryPath);
            DirectorySecurity DSecurity = DInfo.GetAccessControl();
           // Grants the Everyone well-known SID Modify rights. InheritOnly with container and
           // object inheritance means the rule applies to subfolders and files inside the
           // directory, not to the directory itself.
           FileSystemAccessRule FSAccessRule = new FileSystemAccessRule(new SecurityIdentifier(WellKnownSidType.WorldSid, null), System.Security.AccessControl.FileSystemRights.Modify, System.Security.AccessControl.InheritanceFlags.ContainerInherit | System.Security.AccessControl.InheritanceFlags.ObjectInherit, System.Security.AccessControl.PropagationFlags.InheritOnly, System.Security.AccessControl.AccessControlType.Allow);
            // The rule is added to the in-memory security descriptor and takes effect only once
            // SetAccessControl writes it back.
            DSecurity.AddAccessRule(FSAccessRule);
            DInfo.SetAccessControl(DSecurity);
        }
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
