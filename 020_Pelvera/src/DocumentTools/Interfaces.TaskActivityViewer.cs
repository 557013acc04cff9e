/*
 * Declares a handler delegate that takes RemoveAttachmentEventArgs. Also defines the contract for
 * a viewer of one task's activity log, which holds its wizard pages and initializes, loads or
 * cancels loading of a page by its view name.
 */
using System;
using System.Collections.Generic;

using ActivityViews;

namespace DocumentTools
{
    public delegate void ValidationEventHandler(object sender, RemoveAttachmentEventArgs e);
    public interface IActivityLogViewer
    {
        string TaskName { get; set; }
        String TaskType { get; set; }
        string ActivityLogPath { get; set; }
        List<IWizardPage> TaskActivityPages { get; set; }
        void Initialize(string pageViewName);
        void Load(string pageViewName);
        bool CancelLoad(string pageViewName);
    }
}
