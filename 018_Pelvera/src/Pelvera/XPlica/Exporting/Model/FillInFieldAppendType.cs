namespace Pelvera.XPlica.Exporting.Model
{
    public enum FillInFieldAppendType
    {
        DoNotAddNewValues,
        AlwaysAddNewValues,
        UseSharePointDefault,
        // The names that 039's task wizard pages use.
        None = DoNotAddNewValues,
        AllowFillIn = AlwaysAddNewValues,
        PreserveAllSettings = UseSharePointDefault,
        // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
        // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
        AppendDestination = 3,
        AppendSource = 4,
        // The names that 039's metadata file page (App/Export/Ui) uses: no new values, new values always, and the
        // source's values added to the destination's.
        Overwrite = DoNotAddNewValues,
        Append = AlwaysAddNewValues,
        Adjoin = AppendDestination,
        // The names that 039's publish wizard pages (ExportWizard MappingTemplatesPage, UI.Export.IncludeMetaData) use.
        ReplaceContent = Overwrite,
        AppendContentInNewLine = AppendDestination,
        AppendContentInSameLine = AppendSource,
        // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
        // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
        DoNotAppendValue = DoNotAddNewValues,
        PrependValue = 5,
        AppendValue = AlwaysAddNewValues
    }
}
