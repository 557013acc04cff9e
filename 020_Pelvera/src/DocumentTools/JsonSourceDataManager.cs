/*
 * Declares a task status handler delegate that takes DataReadFailEventArgs.
 */
using System.Windows.Forms;
using System.Xml.Serialization;
using Pelvera.DocKIT;




namespace DocumentTools
{
    public delegate void TaskStatusChangedHandler(object sender, DataReadFailEventArgs e);

    
}
