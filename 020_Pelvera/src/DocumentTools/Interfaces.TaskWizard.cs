/*
 * A wizard for one task, given its name, type, application path and new-task flag, shown as a
 * dialog that returns a DialogResult.
 */
using System;
using System.Windows.Forms;

namespace DocumentTools
{
    public interface ITaskWizard
    {
        String TaskName { get; set; }
        String ApplicationPath { get; set; }
        String TaskType { get; set; }
        bool ISNewTask { get; set; }
        DialogResult ShowWizard();
    }
}
