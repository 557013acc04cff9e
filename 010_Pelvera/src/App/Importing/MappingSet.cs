/*
 * Builds, for one target library, the tables that link its fields to incoming data. These are
 * source DataColumns matched by name, user mappings sorted by type into six dictionaries, choice
 * value lists, three special fields, and the fields whose IsValueRequired() is true but that were
 * left without a source. All of this work happens in the constructor. It picks one of four field
 * loops from ColumnMappingMode and MetadataImportOption, and each loop records processed names,
 * classifies special fields and then decides whether the field is unmapped, reporting to
 * ProcessManager.ActivityLog as it goes. AddTermValues is the shared helper that copies choice
 * values for matched fields, and the properties hand the filled collections to callers, most as
 * live references. CollectSystemColumns fills systemMetadataFields from
 * mappingSettings.MetadataSettings, and IsSystemColumn answers membership queries against that
 * list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using Export.Data;

namespace App.Importing
{
    #region public class MappingSet:IDisposable

    public partial class MappingSet : IDisposable
    {
        /// <summary>
        /// Set from the constructor's source and target arguments and not changed afterwards.
        /// SourcePath and TargetPath return them exactly as given, so a null argument comes back as
        /// null.
        /// </summary>
        string sourcePath, targetPath;

        /// <summary>
        /// Names in this list are excluded from unmappedItems with a case-insensitive test, unlike
        /// processedNames.
        /// </summary>
        System.Collections.Generic.List<string> reservedNames;

        /// <summary>
        /// Both lists are created empty in the constructor. processedNames collects each
        /// GetInternalName() whose field has GetInternalName() equal to GetFieldRef(), without
        /// duplicates under ordinal comparison, and a name in it keeps any field with that name out
        /// of unmappedItems. ProcessedNames exposes this same list.
        /// </summary>
        System.Collections.Generic.List<string> extraNames, processedNames;

        /// <summary>
        /// Read by the mapping-mode loops of the constructor, which walk ColumnMapping.Columns, and
        /// by CollectSystemColumns, which reads MetadataSettings. The mode-zero loops never touch
        /// it, so only those paths work with a null value.
        /// </summary>
        Pelvera.DocKIT.Controls.MappingSettings mappingSettings;


        /// <summary>
        /// Builds every mapping table in one pass over libraryIdentity's fields. There are four paths. Mode
        /// zero with any option but ImportSelected matches fields to source columns, or only
        /// classifies them when columns is null. Mode zero with ImportSelected only classifies
        /// fields. Any other mode uses the user mappings in settings: with ImportSelected they are
        /// used alone, otherwise after source columns. Each path records special fields, processed
        /// names and unmapped fields, and reports progress through ProcessManager.ActivityLog.
        /// </summary>
        public MappingSet(FileIdentity identity, System.Collections.Generic.List<System.Data.DataColumn> columns, ColumnMappingSettings columnSettings, Pelvera.DocKIT.Controls.MappingSettings settings, string source, string target)
        {
            // Both paths start empty and are overwritten by the source and target arguments below,
            // before the try block, so their final values never depend on whether field processing
            // succeeds.
            sourcePath = string.Empty;

            targetPath = string.Empty;

            // itemLabels is created outside the try block, and nothing in the constructor adds to
            // it, so ItemLabels starts as an empty dictionary keyed by field.
            itemLabels = new System.Collections.Generic.Dictionary<CacheKey, string>();


            // Only the mapping-mode branch sets or reads this flag. The mode-zero branches never
            // report LibraryColumnsRead at all, successful or not.
            bool columnsReadFailed = false;


            // Stored as given, with no check for null or empty text. Nothing in this class reads
            // either path apart from the two properties.
            sourcePath = source;

            targetPath = target;


            // columnMappingSettings selects the constructor's path and is read without a null check whenever
            // identity is non-null.
            columnMappingSettings = columnSettings;

            // Stored even when null. It must be non-null when ColumnMappingMode is not zero, since
            // both mapping-mode loops read mappingSettings.ColumnMapping.Columns for every field.
            mappingSettings = settings;


            // Everything below runs under one outer try. An exception that no inner catch handles
            // is logged, marks both library activities with awn(), and is rethrown, so the caller
            // gets the exception instead of a MappingSet.
            try
            {
                // May be null. In that case every field loop is skipped and only the two awn()
                // reports at the end are made.
                libraryIdentity = identity;

                // Every collection is created before the libraryIdentity null check, so each
                // property returns an empty, non-null collection when identity is null. DataColumn
                // does not override equality, so columnItems tells columns apart by reference: two
                // columns with the same name from different tables are separate keys.
                columnItems = new Dictionary<DataColumn, CacheKey>();

                // The six dictionaries keyed by MappingColumns are filled only when
                // ColumnMappingMode is not zero, each from one mapping type. In mode zero all six
                // stay empty.
                choiceMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();

                textMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();

                lookupMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();

                numberMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();

                dateMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();

                // userMappings receives the fields whose mapping type equals awt(), ignoring case.
                // This is the same test on the same type value as for the other five dictionaries.
                userMappings = new Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>();


                // Created empty here; no statement in this constructor adds to it.
                extraNames = new System.Collections.Generic.List<string>();

                // Must be filled before the first field is examined, since every unmappedItems
                // test reads it.
                reservedNames = new System.Collections.Generic.List<string>();

                // Holds every field matched to a column or mapping, without duplicates. It is the
                // list MappedItems wraps and one of the lists the unmappedItems test reads.
                mappedItems = new System.Collections.Generic.List<CacheKey>();

                // itemsByName and itemsByAlias are created empty, and the constructor adds nothing
                // to either.
                itemsByName = new Dictionary<string, CacheKey>();

                itemsByAlias = new Dictionary<string, CacheKey>();

                // Gets one StringCollection per matched field whose GetFieldTypeName() is auq() or
                // aur(), through AddTermValues. Fields that matched nothing get no entry, whatever
                // their type.
                itemValueLists = new System.Collections.Generic.Dictionary<CacheKey, StringCollection>();

                // Starts empty. CollectSystemColumns is the only method that writes to it, and
                // this constructor does not call that method.
                systemMetadataFields = new List<CacheKey>();

                // Created empty; the constructor adds no links between fields.
                itemLinks = new Dictionary<CacheKey, CacheKey>();

                // Must exist before the loops, because each loop both adds to it and reads it in
                // the unmappedItems test for the same field.
                processedNames = new System.Collections.Generic.List<string>();

                // Kept free of duplicates by an explicit Contains test before each Add.
                // UnmappedItems returns this same list.
                unmappedItems = new List<CacheKey>();


                // These two names, compared ignoring case, can never be put into unmappedItems. They must
                // be added before the field loops run.
                reservedNames.Add(ImportMessages.awg());

                reservedNames.Add(ImportMessages.awh());


                // A null identity skips every field loop. The else branch at the end then reports
                // both activities with awn(), the collections stay empty, and titleItem,
                // secondaryItem and categoryItem stay null.
                if (libraryIdentity != null)
                {
                    // Zero chooses the direct paths; any other value chooses the user-mapping
                    // paths in the else branch. A null columnSettings makes this read throw, and
                    // the outer catch then rethrows, so construction fails.
                    if (
                        columnMappingSettings
                            .ColumnMappingMode ==
                        0
                    )
                    {
                        // Within mode zero, any option other than ImportSelected takes the
                        // column-matching branch, which then splits on whether columns is null.
                        if (
                            columnMappingSettings
                                .MetadataImportOption !=
                            Pelvera.Dockit.Importing.Model.MetadataOptions
                                .ImportSelected
                        )
                        {
                            // An empty but non-null columns list still takes this branch. Every
                            // query then finds no match, so fields are only classified and tested
                            // for unmappedItems, the same outcome as the null-columns branch.
                            if (columns != null)
                            {
                                // GetListFields() is evaluated once for the loop. Field order
                                // decides which field claims a shared column and which fields end
                                // up in titleItem, secondaryItem and categoryItem.
                                foreach (
                                    CacheKey
                                        listField in
                                        libraryIdentity
                                            .GetListFields()
                                )
                                {
                                    // Each field has its own try block, so an exception from one
                                    // field's methods, such as GetDisplayName() inside the query,
                                    // stops only that field.
                                    try
                                    {
                                        // The query is lazy: it runs when Count() is called and
                                        // again for each First(). A column matches when its name
                                        // equals GetDisplayName() ignoring case, or equals GetDisplayName() with
                                        // every buq() replaced by bxa(). That test is the
                                        // current-culture, case-insensitive String.Compare.
                                        // Columns named п() or р() never match, compared in
                                        // invariant culture ignoring case. Only the first match in
                                        // columns order is used.
                                        IEnumerable<ColumnPair<DataColumn, CacheKey>>
                                            columnMatches =
                                            from theColumn in columns.Cast<DataColumn>().Where(theColumn => (String.Compare(listField.GetDisplayName(), theColumn.ColumnName, true) == 0 || String.Compare(listField.GetDisplayName().Replace(ImportMessages.buq(), ImportMessages.bxa()), theColumn.ColumnName, true) == 0) && (!string.Equals(theColumn.ColumnName, ImportMessages.п(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(theColumn.ColumnName, ImportMessages.р(), StringComparison.InvariantCultureIgnoreCase)))
                                            select new ColumnPair<DataColumn, CacheKey>(theColumn, listField);

                                        // A field whose GetInternalName() equals
                                        // GetFieldRef() has its GetInternalName() recorded
                                        // here, before the unmappedItems check for the same field, so that
                                        // check then excludes it. List.Contains uses ordinal,
                                        // case-sensitive equality, so names that differ only in
                                        // case are treated as different.
                                        if (
                                            listField.GetInternalName() ==
                                                listField.GetFieldRef()
                                                &&
                                                !processedNames.Contains(
                                                    listField.GetInternalName()
                                                )
                                        )
                                        {
                                            // Because the Contains test runs first, a second field
                                            // with the same internal name adds nothing here. That
                                            // field is still excluded from unmappedItems by the
                                            // name already present.
                                            processedNames.Add(
                                                listField.GetInternalName()
                                            );
                                        }


                                        // Count() walks every column and evaluates
                                        // GetDisplayName() and the Replace call for each. Example:
                                        // with columns Name, Size and name and a display name
                                        // NAME, Count() is 2, and First() then yields Name, the
                                        // earlier of the two.
                                        if (
                                            columnMatches
                                                .Count() >
                                                0
                                        )
                                        {
                                            // Both First() calls rerun the query and return the
                                            // same first match in columns order. A second matching
                                            // column is never recorded for this field.
                                            DataColumn
                                                column =
                                                    columnMatches
                                                        .First()
                                                        .column;

                                            // The query pairs every column with listField, so
                                            // matchedField is always listField itself; this
                                            // variable never selects a different field.
                                            CacheKey
                                                matchedField =
                                                    columnMatches
                                                        .First()
                                                        .@field;


                                            // columnItems holds at most one field per column. The first
                                            // field to match a column keeps it, and later fields
                                            // matching the same column are not recorded against
                                            // it. In this branch they are still added to mappedItems and
                                            // passed to AddTermValues.
                                            if (
                                                !columnItems
                                                    .ContainsKey(
                                                        column
                                                    )
                                            )
                                            {
                                                // Only the first field to reach a column is stored
                                                // for it. Example: fields X then Y both match column
                                                // C. After X, columnItems[C] is X, and Y leaves it
                                                // unchanged.
                                                columnItems
                                                    .Add(
                                                        column,
                                                        matchedField
                                                    );
                                            }


                                            // Called before the mappedItems check, and for every
                                            // matching field even when the column was already
                                            // claimed. AddTermValues keeps only the first value
                                            // list per field, so repeat calls for one field add
                                            // nothing.
                                            AddTermValues
                                                (
                                                    matchedField
                                                );


                                            // mappedItems is kept free of duplicates under CacheKey
                                            // equality. It backs MappedItems and is consulted
                                            // before a field may enter unmappedItems.
                                            if (
                                                !mappedItems
                                                    .Contains(
                                                        matchedField
                                                    )
                                            )
                                            {
                                                mappedItems
                                                    .Add(
                                                        matchedField
                                                    );
                                            }
                                        }

                                        // Special-field detection compares GetInternalName() ordinally and
                                        // case-sensitively. The three cases are exclusive for one
                                        // field, but across fields the last match wins: titleItem,
                                        // secondaryItem and categoryItem hold the last matching field, or stay
                                        // null. categoryItem also requires GetFieldTypeName() to
                                        // equal awk().
                                        try
                                        {
                                            // All three tests call GetInternalName() again. An
                                            // exception from it or from GetFieldTypeName() lands
                                            // in the catch below rather than in the per-field
                                            // catch, so the field still reaches the unmappedItems
                                            // test.
                                            if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .Л()
                                                    )
                                            )
                                            {
                                                titleItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awi()
                                                    )
                                            )
                                            {
                                                // Reached only when GetInternalName() does not equal
                                                // Л(), so one field is never both titleItem and
                                                // secondaryItem.
                                                secondaryItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awj()
                                                    ) &&
                                                String.Equals(
                                                    listField
                                                        .GetFieldTypeName(),
                                                    ImportMessages.awk()
                                                )
                                            )
                                            {
                                                // The type test is evaluated only after the name
                                                // test passes, because && short-circuits. A field
                                                // with the awj() name but another type name leaves
                                                // categoryItem as it was.
                                                categoryItem =
                                                    listField;
                                            }

                                            // Runs once per field whose classification does not
                                            // throw, whether or not any special name matched. So
                                            // LibraryContentTypeRead is reported with awl() as
                                            // many times as fields succeed.
                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awl()
                                                );
                                        }
                                        catch (
                                            System.Exception
                                            ex
                                        )
                                        {
                                            // A failure in special-field detection is logged and
                                            // reported with awn() but does not abandon the field;
                                            // the unmappedItems check below still runs for it.
                                            Pelvera
                                                .Windows
                                                .Application
                                                .Logging
                                                .ErrorLog.
                                                ActiveErrorLogWriter
                                                .WriteToLog
                                                (
                                                    ImportMessages
                                                        .aun(),
                                                    ImportMessages
                                                        .awm(),
                                                    ex
                                                        .Message
                                                );


                                            // Reported with awn() for this field only.
                                            // Classification of the following fields carries on
                                            // and reports again for each.
                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awn()
                                                );
                                        }


                                        // A field enters unmappedItems only when all of these hold:
                                        // IsValueRequired() is true, its GetInternalName() is
                                        // not a reserved name (ignoring case), it is not in mappedItems,
                                        // its GetInternalName() is not in processedNames, and it is not
                                        // listed already. This check must come after the mappedItems and
                                        // processedNames updates for the same field, or mapped
                                        // fields would also be reported as unmapped.
                                        if (
                                            listField
                                                .IsValueRequired()
                                            &&
                                            !System.Linq.Enumerable.Contains(
                                                reservedNames,
                                                listField
                                                    .GetInternalName(),
                                                StringComparer
                                                    .InvariantCultureIgnoreCase
                                            )
                                            &&
                                            !mappedItems
                                                .Contains(listField)
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                            &&
                                            !unmappedItems
                                                .Contains(listField)
                                        )
                                        {
                                            // Adds follow field order, so UnmappedItems lists
                                            // fields in the order GetListFields() returned them.
                                            unmappedItems
                                                .Add(listField);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // Per-field catch: a failing field is logged with its
                                        // GetDisplayName() and the loop moves on to the next field. No
                                        // failure flag is set in this mode.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awo(), new object[] { listField.GetDisplayName(), ex.Message });
                                    }
                                }
                            }
                            else
                            {
                                // No source columns: nothing is added to columnItems or mappedItems, so the unmappedItems
                                // check below has no need to test mappedItems.
                                foreach (
                                    CacheKey
                                        listField
                                    in
                                        libraryIdentity
                                            .GetListFields()
                                )
                                {
                                    // Per-field try for the branch without source columns. A
                                    // failure is logged with awp(), and the loop continues with
                                    // the next field.
                                    try
                                    {
                                        // Same processed-name rule as in the column branch: only
                                        // fields whose GetInternalName() equals GetFieldRef() are
                                        // recorded.
                                        if (
                                            listField
                                                .GetInternalName()
                                                ==
                                            listField
                                                .GetFieldRef()
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                        )
                                        {
                                            // Recording the name here, before the unmappedItems
                                            // test below, is what keeps this field out of
                                            // unmappedItems on this path.
                                            processedNames.Add(
                                                listField
                                                    .GetInternalName()
                                            );
                                        }


                                        // This is the first of two identical classification passes
                                        // for each field on this path. One runs before the
                                        // unmappedItems test and one after.
                                        try
                                        {
                                            if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .Л()
                                                    )
                                            )
                                            {
                                                // The last field in order with the Л() name wins, as
                                                // in every other branch.
                                                titleItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awi()
                                                    )
                                            )
                                            {
                                                secondaryItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awj()
                                                    ) &&
                                                string.Equals(
                                                    listField
                                                        .GetFieldTypeName(),
                                                    ImportMessages.awk()
                                                )
                                            )
                                            {
                                                categoryItem =
                                                    listField;
                                            }

                                            // Same per-field awl() report as in the column branch.
                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awl()
                                                );
                                        }
                                        catch (
                                            System.Exception
                                            ex
                                        )
                                        {
                                            // Logged with awm(), then awn() is reported. The
                                            // unmappedItems test below still runs for this field.
                                            Pelvera
                                                .Windows
                                                .Application
                                                .Logging
                                                .ErrorLog.
                                                ActiveErrorLogWriter
                                                .WriteToLog
                                                (
                                                    ImportMessages
                                                        .aun(),
                                                    ImportMessages
                                                        .awm(),
                                                    ex
                                                        .Message
                                                );


                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awn()
                                                );
                                        }


                                        // Example: a field whose IsValueRequired() is true and
                                        // whose GetInternalName() equals GetFieldRef() is already
                                        // in processedNames, so it never enters unmappedItems,
                                        // even with no source at all.
                                        if (
                                            listField
                                                .IsValueRequired()
                                            &&
                                            !System.Linq.Enumerable.Contains(
                                                reservedNames,
                                                listField
                                                    .GetInternalName(),
                                                StringComparer
                                                    .InvariantCultureIgnoreCase
                                            )
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                            &&
                                            !unmappedItems
                                                .Contains(listField)
                                        )
                                        {
                                            // With no columns and no mappings, nothing can keep a
                                            // field out of unmappedItems except the reserved and
                                            // processed names.
                                            unmappedItems
                                                .Add(listField);
                                        }


                                        // This second pass repeats the three tests for the same
                                        // field. ActivityLog therefore receives a second awl() or
                                        // awn() update for each field on this path.
                                        try
                                        {
                                            if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .Л()
                                                    )
                                            )
                                            {
                                                titleItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awi()
                                                    )
                                            )
                                            {
                                                secondaryItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awj()
                                                    ) &&
                                                string.Equals(
                                                    listField
                                                        .GetFieldTypeName(),
                                                    ImportMessages.awk()
                                                )
                                            )
                                            {
                                                categoryItem =
                                                    listField;
                                            }

                                            // Second awl() report for this field, made after the
                                            // unmappedItems decision.
                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awl()
                                                );
                                        }
                                        catch (
                                            System.Exception
                                            ex
                                        )
                                        {
                                            // A failure in this second pass is logged with awm()
                                            // like the first. It does not undo the unmappedItems
                                            // decision already made for the field.
                                            Pelvera
                                                .Windows
                                                .Application
                                                .Logging
                                                .ErrorLog.
                                                ActiveErrorLogWriter
                                                .WriteToLog
                                                (
                                                    ImportMessages
                                                        .aun(),
                                                    ImportMessages
                                                        .awm(),
                                                    ex
                                                        .Message
                                                );


                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awn()
                                                );
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // Logged with awp(), not the awo() used in the column
                                        // branch, so the two paths can be told apart in the log.
                                        // The loop goes on to the next field.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awp(), new object[] { listField.GetDisplayName(), ex.Message });
                                    }
                                }
                            }
                        }
                        else
                        {
                            // ImportSelected in mode zero: no column or mapping matching happens.
                            // columnItems, mappedItems and the mapping dictionaries stay empty, and fields are
                            // only classified.
                            foreach (
                                CacheKey
                                    listField
                                in
                                    libraryIdentity
                                        .GetListFields()
                            )
                            {
                                // Per-field try. Failures are logged with awq() and do not stop
                                // the remaining fields.
                                try
                                {
                                    // Apart from unmappedItems and the three special items,
                                    // processedNames is the only collection this branch fills.
                                    if (
                                        listField
                                            .GetInternalName() ==
                                            listField
                                                .GetFieldRef()
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                    )
                                    {
                                        processedNames.Add(
                                            listField
                                                .GetInternalName()
                                        );
                                    }


                                    // Classification runs before the unmappedItems test, as in the
                                    // column branch. The test does not read titleItem,
                                    // secondaryItem or categoryItem, so this order does not change
                                    // which fields are unmapped.
                                    try
                                    {
                                        if (
                                            String
                                                .Equals(
                                                    listField
                                                        .GetInternalName(),
                                                    ImportMessages
                                                        .Л()
                                                )
                                        )
                                        {
                                            titleItem =
                                                listField;
                                        }
                                        else if (
                                            String
                                                .Equals(
                                                    listField
                                                        .GetInternalName(),
                                                    ImportMessages
                                                        .awi()
                                                )
                                        )
                                        {
                                            secondaryItem =
                                                listField;
                                        }
                                        else if (
                                            String
                                                .Equals(
                                                    listField
                                                        .GetInternalName(),
                                                    ImportMessages
                                                        .awj()
                                                ) &&
                                            string.Equals(
                                                listField
                                                    .GetFieldTypeName(),
                                                ImportMessages.awk()
                                            )
                                        )
                                        {
                                            categoryItem =
                                                listField;
                                        }

                                        // Per-field awl() report, the same as in the other loops.
                                        ProcessManager.
                                            ActivityLog
                                            .UpdateTaskLibraryActivity
                                            (
                                                Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                identity
                                                    .GetFullUrl(),
                                                ImportMessages
                                                    .awl()
                                            );
                                    }
                                    catch (
                                        System.Exception
                                        ex
                                    )
                                    {
                                        Pelvera
                                            .Windows
                                            .Application
                                            .Logging
                                            .ErrorLog.
                                            ActiveErrorLogWriter
                                            .WriteToLog
                                            (
                                                ImportMessages
                                                    .aun(),
                                                ImportMessages
                                                    .awm(),
                                                ex
                                                    .Message
                                            );


                                        ProcessManager.
                                            ActivityLog
                                            .UpdateTaskLibraryActivity
                                            (
                                                Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                identity
                                                    .GetFullUrl(),
                                                ImportMessages
                                                    .awn()
                                            );
                                    }


                                    // With no matching at all, every field whose IsValueRequired()
                                    // is true, and whose name is neither reserved nor processed,
                                    // is reported unmapped on this path.
                                    if (
                                        listField
                                            .IsValueRequired()
                                        &&
                                        !System.Linq.Enumerable.Contains(
                                            reservedNames,
                                            listField
                                                .GetInternalName(),
                                            StringComparer
                                                .InvariantCultureIgnoreCase
                                        )
                                        &&
                                        !processedNames.Contains(
                                            listField
                                                .GetInternalName()
                                        )
                                        &&
                                        !unmappedItems
                                            .Contains(listField)
                                    )
                                    {
                                        unmappedItems
                                            .Add(listField);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Logged with awq() and the field's GetDisplayName(). No
                                    // failure flag exists for this path.
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awq(), new object[] { listField.GetDisplayName(), ex.Message });
                                }
                            }
                        }
                    }
                    else
                    {
                        // Catches whatever escapes the per-field catches in either mapping-mode
                        // loop, such as a failure from GetListFields(). It sets columnsReadFailed
                        // instead of rethrowing, so the outer catch is not reached.
                        try
                        {
                            // In mapping mode, ImportSelected uses user mappings alone. Any other
                            // option matches source columns first and then user mappings.
                            if (
                                columnMappingSettings
                                    .MetadataImportOption ==
                                Pelvera.Dockit.Importing.Model.MetadataOptions
                                    .ImportSelected
                            )
                            {
                                // ImportSelected in mapping mode: only user mappings are
                                // consulted, never source columns, so columnItems stays empty on this
                                // path.
                                foreach (
                                    CacheKey
                                        listField
                                    in
                                        libraryIdentity
                                            .GetListFields()
                                )
                                {
                                    // Per-field try. Failures are logged with awx() and the
                                    // field's GetDisplayName().
                                    try
                                    {
                                        // Processed names are recorded before matching, as in mode
                                        // zero, so a name recorded here still excludes the field
                                        // from unmappedItems when no mapping matches.
                                        if (
                                            listField
                                                .GetInternalName() ==
                                                listField
                                                    .GetFieldRef()
                                                &&
                                                !processedNames.Contains(
                                                    listField
                                                        .GetInternalName()
                                                )
                                        )
                                        {
                                            processedNames.Add(
                                                listField
                                                    .GetInternalName()
                                            );
                                        }


                                        // Reset for each field, so a previous field's match never
                                        // carries over.
                                        CacheKey
                                            matchedField =
                                            null;

                                        Pelvera.DocKIT.Controls.MappingColumns
                                            mapping = null;


                                        // A mapping matches only when its Destination equals
                                        // GetDisplayName() under a case-insensitive comparison. Only the
                                        // first matching entry in ColumnMapping.Columns order is
                                        // used. mappingSettings and its ColumnMapping are
                                        // dereferenced without a check, so they must be set in
                                        // this mode; otherwise every field ends in the per-field
                                        // catch.
                                        IEnumerable
                                            <
                                                MappingPair<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>
                                            >
                                            mappingMatches =
                                            from theMapping in mappingSettings.ColumnMapping.Columns.Cast<Pelvera.DocKIT.Controls.MappingColumns>().Where(theMapping => (String.Compare(listField.GetDisplayName(), theMapping.Destination, true) == 0 || String.Compare(listField.GetDisplayName().Replace(ImportMessages.buq(), ImportMessages.bxa()), theMapping.Destination, true) == 0) && String.Compare(theMapping.Destination, listField.GetDisplayName(), true) == 0)
                                            select new MappingPair<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>(theMapping, listField);

                                        // Count() enumerates all of ColumnMapping.Columns. When no
                                        // entry's Destination matches, the field is only
                                        // classified and tested for unmappedItems.
                                        if (
                                            mappingMatches
                                                .Count() >
                                                0
                                        )
                                        {
                                            // As with the column query, each pair carries
                                            // listField, so matchedField equals listField.
                                            matchedField =
                                                mappingMatches
                                                    .First()
                                                    .@field;

                                            // The first matching entry in ColumnMapping.Columns
                                            // order decides the mapping type. A later entry with
                                            // the same Destination is not used for this field.
                                            mapping =
                                                    mappingMatches
                                                        .First()
                                                        .mapping;

                                            // mapping.type, compared ignoring case, selects
                                            // exactly one dictionary. awr() goes to textMappings
                                            // (TextMappings), aws() to dateMappings (DateMappings), awt()
                                            // to userMappings (UserMappings), awu() to numberMappings
                                            // (NumberMappings), awv() to choiceMappings (ChoiceMappings) and
                                            // aww() to lookupMappings (LookupMappings). Each dictionary
                                            // keeps the first field stored for a given mapping
                                            // entry.
                                            if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .awr(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // The ContainsKey guard keeps the first field stored
                                                // for a mapping entry. A second field matching the
                                                // same entry leaves the dictionary unchanged but is
                                                // still added to mappedItems below.
                                                if (
                                                    !textMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    textMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .aws(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // Same first-field-wins rule, applied to
                                                // dateMappings.
                                                if (
                                                    !dateMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    dateMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .awt(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // Same rule for userMappings.
                                                if (
                                                    !userMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    userMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .awu(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // Same rule for numberMappings.
                                                if (
                                                    !numberMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    numberMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .awv(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // Same rule for choiceMappings.
                                                if (
                                                    !choiceMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    choiceMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        mapping
                                                            .type,
                                                        ImportMessages
                                                            .aww(),
                                                        StringComparison
                                                            .InvariantCultureIgnoreCase
                                                    )
                                            )
                                            {
                                                // Same rule for lookupMappings, the last type
                                                // tested. A type matching none of the six falls
                                                // through with no dictionary entry.
                                                if (
                                                    !lookupMappings
                                                        .ContainsKey(
                                                            mapping
                                                        )
                                                )
                                                {
                                                    lookupMappings
                                                        .Add(
                                                            mapping,
                                                            matchedField
                                                        );
                                                }
                                            }

                                            // The field goes into mappedItems even when mapping.type
                                            // matched none of the six types. Such a field is
                                            // recorded in no mapping dictionary but still never
                                            // reaches unmappedItems.
                                            if (
                                                !mappedItems
                                                    .Contains(
                                                        matchedField
                                                    )
                                            )
                                            {
                                                mappedItems
                                                    .Add(
                                                        matchedField
                                                    );
                                            }


                                            // Here AddTermValues runs after the mappedItems
                                            // update. The order has no effect, since AddTermValues
                                            // only touches itemValueLists.
                                            AddTermValues
                                                (
                                                    matchedField
                                                );
                                        }

                                        // Same classification and per-field ActivityLog reporting
                                        // as in the mode-zero loops.
                                        try
                                        {
                                            if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .Л()
                                                    )
                                            )
                                            {
                                                titleItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awi()
                                                    )
                                            )
                                            {
                                                secondaryItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awj()
                                                    ) &&
                                                String.Equals(
                                                    listField
                                                        .GetFieldTypeName(),
                                                    ImportMessages.awk()
                                                )
                                            )
                                            {
                                                categoryItem =
                                                    listField;
                                            }

                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awl()
                                                );
                                        }
                                        catch (
                                            System.Exception
                                            ex
                                        )
                                        {
                                            Pelvera
                                                .Windows
                                                .Application
                                                .Logging
                                                .ErrorLog.
                                                ActiveErrorLogWriter
                                                .WriteToLog
                                                (
                                                    ImportMessages
                                                        .aun(),
                                                    ImportMessages
                                                        .awm(),
                                                    ex
                                                        .Message
                                                );


                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awn()
                                                );
                                        }


                                        // Here mappedItems holds fields matched through a mapping, so a
                                        // mapped field is kept out of unmappedItems.
                                        if (
                                            listField
                                                .IsValueRequired()
                                            &&
                                            !System.Linq.Enumerable.Contains(
                                                reservedNames,
                                                listField
                                                    .GetInternalName(),
                                                StringComparer
                                                    .InvariantCultureIgnoreCase
                                            )
                                            &&
                                            !mappedItems
                                                .Contains(listField)
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                            &&
                                            !unmappedItems
                                                .Contains(listField)
                                        )
                                        {
                                            unmappedItems
                                                .Add(listField);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // Logged with awx(), and the loop moves to the next field.
                                        // columnsReadFailed stays false for a failure caught here.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awx(), new object[] { listField.GetDisplayName(), ex.Message });
                                    }
                                }
                            }
                            else
                            {
                                // Other metadata options in mapping mode: source columns are
                                // matched first, then user mappings, and a mapping can displace a
                                // direct column match from columnItems.
                                foreach (
                                    CacheKey
                                        listField
                                    in
                                        libraryIdentity
                                            .GetListFields()
                                )
                                {
                                    // Per-field try. Failures are logged with awy(), and the loop
                                    // continues.
                                    try
                                    {
                                        // Same processed-name rule as the other loops, applied
                                        // before either matching step.
                                        if (
                                            listField
                                                .GetInternalName()
                                                ==
                                            listField
                                                .GetFieldRef()
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                        )
                                        {
                                            processedNames.Add(
                                                listField
                                                    .GetInternalName()
                                            );
                                        }


                                        // column, columnField, matchedField and mapping are reset
                                        // for each field, so a null value means the matching step
                                        // found nothing for this field.
                                        DataColumn column = null;

                                        CacheKey columnField = null;

                                        CacheKey
                                            matchedField =
                                            null;

                                        Pelvera.DocKIT.Controls.MappingColumns
                                            mapping = null;


                                        // Direct column matching must run before mapping matching
                                        // in this branch, because the mapping step below removes
                                        // columns from columnItems. In the reverse order the direct match
                                        // would add back a column that a mapping had already
                                        // claimed.
                                        if (columns != null)
                                        {
                                            // Same column-name test as in mode zero, including the
                                            // exclusion of п() and р() columns and the buq()/bxa()
                                            // variant.
                                            IEnumerable<ColumnPair<DataColumn, CacheKey>>
                                                columnMatches =
                                                from theColumn in columns.Cast<DataColumn>().Where(theColumn => (String.Compare(listField.GetDisplayName(), theColumn.ColumnName, true) == 0 || String.Compare(listField.GetDisplayName().Replace(ImportMessages.buq(), ImportMessages.bxa()), theColumn.ColumnName, true) == 0) && (!string.Equals(theColumn.ColumnName, ImportMessages.п(), StringComparison.InvariantCultureIgnoreCase) && !string.Equals(theColumn.ColumnName, ImportMessages.р(), StringComparison.InvariantCultureIgnoreCase)))
                                                select new ColumnPair<DataColumn, CacheKey>(theColumn, listField);

                                            // Skipped when columns is null; the field can then be
                                            // mapped only through a user mapping.
                                            if (columnMatches.Count() > 0)
                                            {
                                                column = columnMatches.First().column;

                                                // columnField is listField, since the query pairs
                                                // every column with it.
                                                columnField = columnMatches.First().@field;

                                                // Unlike the mode-zero column branch, mappedItems and
                                                // AddTermValues are reached only when this field is
                                                // the one that adds the column to columnItems. If an earlier
                                                // field already claimed the column, this field gains
                                                // nothing from the direct match and can still end up
                                                // in unmappedItems.
                                                if (!columnItems.ContainsKey(column))
                                                {
                                                    // Claims the column for this field. The mapping step
                                                    // below, for this or a later field, may remove it
                                                    // again.
                                                    columnItems.Add(column, columnField);

                                                    if (!mappedItems.Contains(columnField))
                                                    {
                                                        mappedItems.Add(columnField);
                                                    }

                                                    // Runs only for the field that claimed the column. A
                                                    // later mapping match for the same field calls
                                                    // AddTermValues again, and the first stored list is
                                                    // kept.
                                                    AddTermValues(columnField);
                                                }
                                            }
                                        }


                                        // Runs even when the direct column match above succeeded.
                                        // One field can then sit in columnItems and in a mapping
                                        // dictionary at once, unless a removal below takes its
                                        // column out.
                                        IEnumerable
                                            <
                                                MappingPair<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>
                                            >
                                            mappingMatches =
                                            from theMapping in mappingSettings.ColumnMapping.Columns.Cast<Pelvera.DocKIT.Controls.MappingColumns>().Where(theMapping => (String.Compare(listField.GetDisplayName(), theMapping.Destination, true) == 0 || string.Compare(listField.GetDisplayName().Replace(ImportMessages.buq(), ImportMessages.bxa()), theMapping.Destination, true) == 0) && string.Compare(theMapping.Destination, listField.GetDisplayName(), true) == 0)
                                            select new MappingPair<Pelvera.DocKIT.Controls.MappingColumns, CacheKey>(theMapping, listField);


                                        // With no matching mapping, any direct column match made
                                        // above stays in columnItems untouched.
                                        if (
                                            mappingMatches
                                                .Count() >
                                                0
                                        )
                                        {
                                            matchedField =
                                                mappingMatches
                                                    .First()
                                                    .@field;

                                            mapping =
                                                mappingMatches
                                                    .First()
                                                    .mapping;

                                            // When columns is null this test fails even for an
                                            // awr() type, so the field falls through to the
                                            // remaining type tests. Unless one of them matches, it
                                            // is stored in no dictionary but still enters
                                            // mappedItems below.
                                            if (String.Equals(mapping.type, ImportMessages.awr(), StringComparison.InvariantCultureIgnoreCase) && columns != null)
                                            {
                                                // For an awr() mapping, the source column whose name
                                                // equals the mapping's Destination, ignoring case,
                                                // is dropped from columnItems. That column is then imported
                                                // through textMappings only, not also as a direct column
                                                // match. Remove runs only after the Keys check, so a
                                                // column that was never added is left alone.
                                                DataColumn destinationColumn = columns.Find(theColumn => string.Equals(theColumn.ColumnName, mapping.Destination, StringComparison.InvariantCultureIgnoreCase));

                                                // Find returns only the first column whose name
                                                // equals Destination ignoring case. A second such
                                                // column, if it was claimed, stays in columnItems.
                                                if (destinationColumn != null && columnItems.Keys.Contains(destinationColumn))
                                                {
                                                    columnItems.Remove(destinationColumn);
                                                }

                                                // The textMappings entry is added even when no
                                                // column was removed, for example when Destination
                                                // names no source column.
                                                if (!textMappings.ContainsKey(mapping))
                                                {
                                                    textMappings.Add(mapping, matchedField);
                                                }
                                            }
                                            else if (String.Equals(mapping.type, ImportMessages.awt(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // userMappings is tested second here, ahead of
                                                // dates, unlike the ImportSelected branch. Each test
                                                // still compares mapping.type against its own
                                                // ImportMessages value.
                                                if (!userMappings.ContainsKey(mapping))
                                                {
                                                    userMappings.Add(mapping, matchedField);
                                                }
                                            }
                                            else if (String.Equals(mapping.type, ImportMessages.aws(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Date mappings keep the first field stored per
                                                // entry.
                                                if (!dateMappings.ContainsKey(mapping))
                                                {
                                                    dateMappings.Add(mapping, matchedField);
                                                }
                                            }
                                            else if (String.Equals(mapping.type, ImportMessages.awu(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Number mappings follow the same first-wins rule.
                                                if (!numberMappings.ContainsKey(mapping))
                                                {
                                                    numberMappings.Add(mapping, matchedField);
                                                }
                                            }
                                            else if (String.Equals(mapping.type, ImportMessages.awv(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Choice mappings follow the same first-wins rule.
                                                if (!choiceMappings.ContainsKey(mapping))
                                                {
                                                    choiceMappings.Add(mapping, matchedField);
                                                }
                                            }
                                            else if (String.Equals(mapping.type, ImportMessages.aww(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                // Lookup mappings follow the same first-wins rule.
                                                if (!lookupMappings.ContainsKey(mapping))
                                                {
                                                    lookupMappings.Add(mapping, matchedField);
                                                }
                                            }

                                            // Runs for every mapping type, including one that
                                            // matched none of the six type tests.
                                            if (columns != null)
                                            {
                                                // Example: display name Total, columns ordered total
                                                // then Total. The direct match earlier claimed
                                                // total, because it came first ignoring case. Find
                                                // here returns Total, so the Remove below has no
                                                // effect and total stays in columnItems.
                                                DataColumn exactColumn = columns.Find(theColumn => string.Equals(theColumn.ColumnName, listField.GetDisplayName()));

                                                if (exactColumn != null)
                                                {
                                                    // For any mapping type, the column whose name equals
                                                    // GetDisplayName() exactly (ordinal, case-sensitive) is
                                                    // removed from columnItems, so the user mapping takes over
                                                    // from the direct column match made earlier for this
                                                    // field. A column that matched only ignoring case,
                                                    // or only through the buq()/bxa() replacement, stays
                                                    // in columnItems unless the awr() branch above removed it.
                                                    // Dictionary.Remove on an absent key returns false
                                                    // and does not throw.
                                                    columnItems.Remove(exactColumn);
                                                }
                                            }

                                            // A field with a mapping is in mappedItems whether or
                                            // not its direct column match survived the removals
                                            // above.
                                            if (!mappedItems.Contains(matchedField))
                                            {
                                                mappedItems.Add(matchedField);
                                            }

                                            // Called whenever a mapping matched, even if the
                                            // direct match above already called AddTermValues for
                                            // this field. The ContainsKey test there keeps the
                                            // first value list.
                                            AddTermValues(matchedField);
                                        }

                                        // Classification runs after both matching steps here. It
                                        // uses only GetInternalName() and GetFieldTypeName(), so
                                        // matching results do not affect it.
                                        try
                                        {
                                            if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .Л()
                                                    )
                                            )
                                            {
                                                titleItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awi()
                                                    )
                                            )
                                            {
                                                secondaryItem =
                                                    listField;
                                            }
                                            else if (
                                                String
                                                    .Equals(
                                                        listField
                                                            .GetInternalName(),
                                                        ImportMessages
                                                            .awj()
                                                    ) &&
                                                String.Equals(
                                                    listField
                                                        .GetFieldTypeName(),
                                                    ImportMessages.awk()
                                                )
                                            )
                                            {
                                                categoryItem =
                                                    listField;
                                            }

                                            // Per-field awl() report, as in the other loops.
                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awl()
                                                );
                                        }
                                        catch (
                                            System.Exception
                                            ex
                                        )
                                        {
                                            Pelvera
                                                .Windows
                                                .Application
                                                .Logging
                                                .ErrorLog.
                                                ActiveErrorLogWriter
                                                .WriteToLog
                                                (
                                                    ImportMessages
                                                        .aun(),
                                                    ImportMessages
                                                        .awm(),
                                                    ex
                                                        .Message
                                                );


                                            ProcessManager.
                                                ActivityLog
                                                .UpdateTaskLibraryActivity
                                                (
                                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead,
                                                    identity
                                                        .GetFullUrl(),
                                                    ImportMessages
                                                        .awn()
                                                );
                                        }


                                        // mappedItems here includes fields matched by a column
                                        // alone and fields matched by a mapping. Either keeps the
                                        // field out of unmappedItems.
                                        if (
                                            listField
                                                .IsValueRequired()
                                            &&
                                            !System.Linq.Enumerable.Contains(
                                                reservedNames,
                                                listField
                                                    .GetInternalName(),
                                                StringComparer
                                                    .InvariantCultureIgnoreCase
                                            )
                                            &&
                                            !mappedItems
                                                .Contains(listField)
                                            &&
                                            !processedNames.Contains(
                                                listField
                                                    .GetInternalName()
                                            )
                                            &&
                                            !unmappedItems
                                                .Contains(listField)
                                        )
                                        {
                                            unmappedItems
                                                .Add(listField);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // This log passes ex.Message before GetInternalName(),
                                        // while the other per-field logs pass GetDisplayName()
                                        // first, so awy() receives its arguments in this order.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awy(), new object[] { ex.Message, listField.GetInternalName() });
                                    }
                                }
                            }
                        }
                        catch (
                            System.Exception
                            ex
                        )
                        {
                            // columnsReadFailed is set only when an exception escapes the
                            // per-field catches, for example while enumerating libraryIdentity's fields. A
                            // failure caught for a single field does not set it, so
                            // LibraryColumnsRead can still be reported with awl() after some
                            // fields failed.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.awz(), ex.Message);
                            // Set only by this catch. When it is true, the LibraryColumnsRead
                            // report below is skipped, and the exception itself is not rethrown.
                            columnsReadFailed = true;
                        }

                        // Reached after either mapping-mode loop, whether or not individual fields
                        // failed.
                        if (!columnsReadFailed)
                        {
                            // LibraryColumnsRead is reported once per library here. The loops
                            // report LibraryContentTypeRead once per field.
                            ProcessManager.
                                ActivityLog
                                .UpdateTaskLibraryActivity
                                (
                                    Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryColumnsRead,
                                    identity
                                        .GetFullUrl(),
                                    ImportMessages
                                        .awl()
                                );
                        }
                    }
                }
                else
                {
                    // With no identity there is no URL to read, so both reports pass string.Empty.
                    ProcessManager.ActivityLog.UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryColumnsRead, string.Empty, ImportMessages.awn());

                    ProcessManager.ActivityLog.UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead, string.Empty, ImportMessages.awn());
                }
            }
            catch (Exception ex)
            {
                // The same aun() value is passed as both of the first two arguments here.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.aun(), ex.Message);


                // Both activities are marked awn() before the rethrow, whichever branch failed.
                ProcessManager.ActivityLog.UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryColumnsRead, identity.GetFullUrl(), ImportMessages.awn());

                ProcessManager.ActivityLog.UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryContentTypeRead, identity.GetFullUrl(), ImportMessages.awn());


                // throw; keeps the original stack trace. The caller sees the exception, and no
                // MappingSet is produced.
                throw;
            }
        }

        #region Properties


        /// <summary>
        /// Returns the identity passed to the constructor, which may be null.
        /// </summary>
        public FileIdentity Library { get { return libraryIdentity; } }

        /// <summary>
        /// Returns the live list, not a copy. Callers that add or remove entries change what this
        /// object reports.
        /// </summary>
        public System.Collections.Generic.List<CacheKey> UnmappedItems { get { return unmappedItems; } }

        /// <summary>
        /// AsReadOnly wraps mappedItems without copying: later additions show through, but callers cannot
        /// add or remove entries.
        /// </summary>
        public ReadOnlyCollection<CacheKey> MappedItems { get { return mappedItems.AsReadOnly(); } }

        /// <summary>
        /// Live dictionary; the constructor leaves both this one and ItemsByAlias empty.
        /// </summary>
        public Dictionary<string, CacheKey> ItemsByName { get { return itemsByName; } }

        public Dictionary<string, CacheKey> ItemsByAlias { get { return itemsByAlias; } }

        /// <summary>
        /// Null when no field's GetInternalName() equals Л(); when several do, it holds the last one in
        /// field order.
        /// </summary>
        public CacheKey TitleItem { get { return titleItem; } }

        /// <summary>
        /// Null when no field's GetInternalName() equals awi(); when several do, it holds the last one in
        /// field order.
        /// </summary>
        public CacheKey SecondaryItem { get { return secondaryItem; } }

        /// <summary>
        /// Needs both GetInternalName() equal to awj() and GetFieldTypeName() equal to awk().
        /// Null when no field qualifies, otherwise the last qualifying field.
        /// </summary>
        public CacheKey CategoryItem { get { return categoryItem; } }

        public Dictionary<CacheKey, CacheKey> ItemLinks { get { return itemLinks; } }

        public Dictionary<CacheKey, string> ItemLabels { get { return itemLabels; } }

        /// <summary>
        /// The setter replaces the dictionary itself. AddTermValues writes to whichever dictionary
        /// is current when it runs, and after construction nothing in this class calls it again.
        /// </summary>
        public System.Collections.Generic.Dictionary<CacheKey, StringCollection> ItemValueLists { get { return itemValueLists; } set { itemValueLists = value; } }

        /// <summary>
        /// Maps each source column to the single field that claimed it. It is filled only when
        /// columns is non-null and MetadataImportOption is not ImportSelected, and in mapping mode
        /// user mappings may have removed entries.
        /// </summary>
        public Dictionary<DataColumn, CacheKey> ColumnItems { get { return columnItems; } }

        /// <summary>
        /// Like the five dictionaries below, it holds entries only when ColumnMappingMode is not
        /// zero, and each maps a mapping entry to the first field that matched it.
        /// </summary>
        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> TextMappings { get { return textMappings; } }

        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> ChoiceMappings { get { return choiceMappings; } }

        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> LookupMappings { get { return lookupMappings; } }

        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> NumberMappings { get { return numberMappings; } }

        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> DateMappings { get { return dateMappings; } }

        public Dictionary<Pelvera.DocKIT.Controls.MappingColumns, CacheKey> UserMappings { get { return userMappings; } }

        #endregion

        #region Helper Classes

        /// <summary>
        /// Maps a name through a fixed table of ImportMessages values and returns either the mapped
        /// value or the input.
        /// </summary>
        private string MapImageFieldName(string name)
        {
            // Defaults to the input, so an unlisted name, or null, is returned unchanged.
            string target = name;

            // Tests run in order and stop at the first ordinal, case-sensitive match. avu(),
            // avv(), avy() and awa() map to themselves, giving the same result as an unlisted
            // name; avw(), avx(), avz() and awb() become awc(), awd(), awe() and awf().
            if (string.Equals(name, ImportMessages.avu())) target = ImportMessages.avu();
            else if (string.Equals(name, ImportMessages.avv())) target = ImportMessages.avv();
            else if (string.Equals(name, ImportMessages.avw())) target = ImportMessages.awc();
            else if (string.Equals(name, ImportMessages.avx())) target = ImportMessages.awd();
            else if (string.Equals(name, ImportMessages.avy())) target = ImportMessages.avy();
            else if (string.Equals(name, ImportMessages.avz())) target = ImportMessages.awe();
            else if (string.Equals(name, ImportMessages.awa())) target = ImportMessages.awa();
            else if (string.Equals(name, ImportMessages.awb())) target = ImportMessages.awf();


            return target;
        }

        /// <summary>
        /// The first five entries map to fixed strings. The rest look the name up through
        /// libraryIdentity.GetFieldInternalName, so they need a non-null libraryIdentity and their result
        /// depends on that library. Unlisted names come back unchanged, and all comparisons are
        /// ordinal and case-sensitive.
        /// </summary>
        private string MapContentTypeProperty(string name)
        {
            string target = name;

            // The chain stops at the first match. For the library-backed entries, the argument
            // passed to GetFieldInternalName is the same string that matched name.
            if (string.Equals(name, ImportMessages.aus())) target = ImportMessages.avp();
            else if (string.Equals(name, ImportMessages.aut())) target = ImportMessages.avq();
            else if (string.Equals(name, ImportMessages.auu())) target = ImportMessages.avr();
            else if (string.Equals(name, ImportMessages.auv())) target = ImportMessages.avs();
            else if (string.Equals(name, ImportMessages.auw())) target = ImportMessages.avt();
            else if (string.Equals(name, ImportMessages.aux())) target = libraryIdentity.GetFieldInternalName(ImportMessages.aux());
            else if (string.Equals(name, ImportMessages.auy())) target = libraryIdentity.GetFieldInternalName(ImportMessages.auy());
            else if (string.Equals(name, ImportMessages.auz())) target = libraryIdentity.GetFieldInternalName(ImportMessages.auz());
            else if (string.Equals(name, ImportMessages.ava())) target = libraryIdentity.GetFieldInternalName(ImportMessages.ava());
            else if (string.Equals(name, ImportMessages.avb())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avb());
            else if (string.Equals(name, ImportMessages.avc())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avc());
            else if (string.Equals(name, ImportMessages.avd())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avd());
            else if (string.Equals(name, ImportMessages.ave())) target = libraryIdentity.GetFieldInternalName(ImportMessages.ave());
            else if (string.Equals(name, ImportMessages.avf())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avf());
            else if (string.Equals(name, ImportMessages.avg())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avg());
            else if (string.Equals(name, ImportMessages.avh())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avh());
            else if (string.Equals(name, ImportMessages.avi())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avi());
            else if (string.Equals(name, ImportMessages.avj())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avj());
            else if (string.Equals(name, ImportMessages.avk())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avk());
            else if (string.Equals(name, ImportMessages.avl())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avl());
            else if (string.Equals(name, ImportMessages.avm())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avm());
            else if (string.Equals(name, ImportMessages.avn())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avn());
            else if (string.Equals(name, ImportMessages.avo())) target = libraryIdentity.GetFieldInternalName(ImportMessages.avo());


            // For library-backed entries, whatever GetFieldInternalName returns is passed back
            // without further checks.
            return target;
        }

        #endregion

        #region Properties

        public string SourcePath { get { return sourcePath; } }

        public string TargetPath { get { return targetPath; } }


        /// <summary>
        /// Live list of GetInternalName() values, compared ordinally when the constructor tests
        /// membership.
        /// </summary>
        public System.Collections.Generic.List<string> ProcessedNames { get { return processedNames; } }

        #endregion

        #region METHODS

        #region Private



        /// <summary>
        /// Builds a value list only for fields whose GetFieldTypeName() equals auq() or
        /// aur(), ignoring case. The values are copied into a new StringCollection at call time, so
        /// later changes to the field's own collection do not show in itemValueLists. Example: a field with 3
        /// values gives an array of length 3 and a collection of 3 entries in the same order,
        /// duplicates included.
        /// </summary>
        private void AddTermValues(CacheKey listField)
        {
            // Uses the static String.Equals, so a field whose GetFieldTypeName() is null gets no
            // value list rather than throwing.
            if (String.Equals(listField.GetFieldTypeName(), ImportMessages.auq(), StringComparison.InvariantCultureIgnoreCase) || String.Equals(listField.GetFieldTypeName(), ImportMessages.aur(), StringComparison.InvariantCultureIgnoreCase))
            {
                // GetChoices() is read twice, once to size the array and once to copy into it. The
                // array length is the choice count at the first read.
                string[] values = new string[listField.GetChoices().Count];

                listField.GetChoices().CopyTo(values, 0);

                // A new StringCollection is built for every call, even when the field already has
                // an entry and this one will be dropped.
                StringCollection valueCollection = new StringCollection();

                // AddRange keeps order and duplicates, so the collection mirrors the array
                // exactly.
                valueCollection.AddRange(values);


                // Only the first collection for a field is kept. When several matches call this
                // for one field, the later copies are built and then discarded.
                if (!itemValueLists.ContainsKey(listField))
                {
                    itemValueLists
                        .Add(
                            listField,
                            valueCollection
                        );
                }

                // Clears only the local array reference. valueCollection keeps its own entries, so
                // the stored collection is unaffected.
                values = null;
            }
        }


        /// <summary>
        /// Rebuilds systemMetadataFields from mappingSettings.MetadataSettings. For each option that writes a
        /// value into a user-chosen column, every field whose GetDisplayName() equals the chosen name
        /// (invariant culture, ignoring case) is added. Clearing first stops repeated calls from
        /// piling up entries.
        /// </summary>
        private void CollectSystemColumns()
        {
            systemMetadataFields.Clear();

            // One try covers every block. The first exception, such as a null MetadataSettings or
            // libraryIdentity, skips all remaining blocks, while fields added before it stay in
            // systemMetadataFields.
            try
            {
                // Each block checks mappingSettings again, so a null settings object leaves systemMetadataFields
                // empty instead of throwing.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileCreatedDateOptions == Pelvera.DocKIT.Controls.SystemDateUpdateOptions.MetadataFileColumn)
                {
                    // Each block walks all fields and adds every match, so two fields with the
                    // same display name, ignoring case, are both added.
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        // String.Compare sorts null before any non-null string, so a null setting
                        // value matches only a field whose GetDisplayName() is also null.
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileCreatedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            // There is no Contains check. A field named by two different options
                            // is added once per option, so systemMetadataFields can hold
                            // duplicates.
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same pattern for the file modified date option, keyed on FileModifiedDate.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileModifiedDateOptions == Pelvera.DocKIT.Controls.SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileModifiedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same pattern for the folder created date, keyed on FolderCreatedDate.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderCreatedDateOptions == Pelvera.DocKIT.Controls.SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderCreatedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same pattern for the folder modified date, keyed on FolderModifiedDate.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderModifiedDateOptions == Pelvera.DocKIT.Controls.SystemDateUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderModifiedDate, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // User options use SystemUserUpdateOptions.MetadataFileColumn instead of the date
                // enum, with the same matching by display name.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderCreatedByOptions == Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderCreatedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same user-option pattern for FolderModifiedBy.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderModifiedByOptions == Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderModifiedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same user-option pattern for FileCreatedBy.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileCreatedByOptions == Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileCreatedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same user-option pattern for FileModifiedBy.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileModifiedByOptions == Pelvera.DocKIT.Controls.SystemUserUpdateOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileModifiedBy, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Content type uses ContentTypeOptions.FromMetadata as its trigger value instead
                // of MetadataFileColumn.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileContentTypeOption == Pelvera.DocKIT.Controls.ContentTypeOptions.FromMetadata)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileContentType, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Same content-type pattern for folders, keyed on FolderContentType.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderContentTypeOption == Pelvera.DocKIT.Controls.ContentTypeOptions.FromMetadata)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderContentType, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                    }
                }

                // Approval status checks two setting values against each field, the status column
                // name and the comment column name.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FileContentApprovalStatus == Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        // Checked before the comment column. A field whose display name equals
                        // both setting values is added once by this block, not twice.
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                        else
                        {
                            // Reached only when the status column name did not match this field.
                            if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FileContentApprovalStatusComment, true, CultureInfo.InvariantCulture) == 0)
                            {
                                systemMetadataFields.Add(listField);
                            }
                        }
                    }
                }

                // Same two-name pattern for folder approval status.
                if (mappingSettings != null && mappingSettings.MetadataSettings.FolderContentApprovalStatus == Pelvera.DocKIT.Controls.ContentApprovalStatusOptions.MetadataFileColumn)
                {
                    foreach (
                        CacheKey
                            listField in
                            libraryIdentity
                                .GetListFields()
                    )
                    {
                        // The status column name takes precedence over the comment name for a
                        // field matching both, as in the file block.
                        if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName, true, CultureInfo.InvariantCulture) == 0)
                        {
                            systemMetadataFields.Add(listField);
                        }
                        else
                        {
                            if (String.Compare(listField.GetDisplayName(), mappingSettings.MetadataSettings.FolderContentApprovalStatusComment, true, CultureInfo.InvariantCulture) == 0)
                            {
                                systemMetadataFields.Add(listField);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged with aup(). The exception is not rethrown, so callers keep whatever
                // partial list was built before the failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.aup(), ex.Message);
            }
        }



        /// <summary>
        /// A null field counts as a system column, so callers treat it as excluded. A listed field
        /// is logged by its GetDisplayName() every time it is queried. A null systemMetadataFields gives false. The answer
        /// reflects the last CollectSystemColumns run; systemMetadataFields starts empty, so before any run every
        /// non-null field gives false.
        /// </summary>
        private bool IsSystemColumn(CacheKey listField)
        {
            if (listField != null)
            {
                // List.Contains uses the default equality of CacheKey, so a distinct object that
                // compares equal to a listed field also counts as a system column.
                if (systemMetadataFields != null && systemMetadataFields.Contains(listField))
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.aun(), ImportMessages.auo(), listField.GetDisplayName());

                    return true;
                }
                else
                {
                    // Also returned when systemMetadataFields is null, so a missing list never
                    // marks a non-null field as a system column.
                    return false;
                }
            }
            else
            {
                // Reached only for a null field. Returning true makes callers that skip system
                // columns skip it as well.
                return true;
            }
        }



        #endregion

        #endregion



        #region IDisposable

        /// <summary>
        /// Has an empty body. Calling it releases nothing, and every collection stays reachable
        /// through the properties afterwards.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }

    #endregion
}
