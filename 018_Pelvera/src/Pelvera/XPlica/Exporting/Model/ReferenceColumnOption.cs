namespace Pelvera.XPlica.Exporting.Model
{
    public enum ReferenceColumnOption
    {
        UseCommonReference,
        UseSpecificReference,
        UseDefaultTemplate,
        // The names that 039's task wizard pages use.
        DatabaseColumnDefaultValue = UseDefaultTemplate,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        CreateReferenceColumnTemplate = 3,
        // The names that 039's publish wizard item options page (ExportWizard.ItemOptionsPage) uses.
        XML = UseDefaultTemplate,
        // The names that 039's reference settings dialog (ReferenceSelection\ReferenceSettingsDialog) uses.
        Common = UseCommonReference,
        Individual = UseSpecificReference,
        Template = UseDefaultTemplate,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        Use_Template = UseDefaultTemplate
    }
}
