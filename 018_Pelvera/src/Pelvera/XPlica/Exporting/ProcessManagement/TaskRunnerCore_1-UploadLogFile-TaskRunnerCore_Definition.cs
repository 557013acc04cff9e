/*
 * Uploads the run's log file using migration credentials. It first fills the user and password
 * fields from the current process's domain and user name, then replaces them with decrypted stored
 * values, logging each step with the password masked. It tries the upload whatever the decryption
 * outcome.
 */
using System;
using System.Security.Principal;
using Pelvera.XPlica.Exporting.Common;
using System.Security;
using Pelvera.XPlica.Exporting.ProcessManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// TaskRunnerCore 
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase
    {
        private void UploadLogTrace()
        {
            // Default credentials are made from domain and user name joined by a separator
            // constant; whichever value decryption below does not replace is passed to the upload.
            sourceUserName = System.Environment.UserDomainName + ProgressConstants.s99 + System.Environment.UserName;
            sourceUserPwd = sourceUserName;
            
            try
            {
                OnAddLogInformation(InformationType.Information, InformationLog.UploadLogFilInformation, sourceUserName);
                sourceUserName = SecurityManager.DecryptMessage(strMigrationUser);
                OnAddLogInformation(InformationType.Information, InformationLog.UploadLogFilInformation, sourceUserName);
                sourceUserPwd = SecurityManager.DecryptMessage(strMigrationPassword);
                OnAddLogInformation(InformationType.Information, InformationLog.UploadLogFilInformation, "********");
            }
            catch (Exception ex)
            {
                OnAddExceptionErrorLog(InformationLog.UnableToDecrypt, ex.Message, true);
            }
            finally
            {
               // Runs in finally, so the upload is tried even after a decryption failure; upload
               // errors are logged separately.
               try
               {
                 LogViewer.UploadToDestination(sourceUserName, sourceUserPwd, ProgressConstants.@default);
               }
               catch (Exception exp)
               {
                   OnAddExceptionErrorLog(InformationLog.UnableToUploadLog, exp.Message, true);
               }
            }
        }
    }
}
