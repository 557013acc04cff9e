/*
 * A loader for a task account, named by TaskAccountName, with a cancel flag.
 */
using System;
using System.Windows.Forms;

namespace DocumentTools
{
    public interface ITaskAccountLoader
    {
        void Load();  
        Boolean  CancelLoad { get; set; }
        String TaskAccountName { get; set; }
    }
}
