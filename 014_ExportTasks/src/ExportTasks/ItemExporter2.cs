using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using System;
using System.Threading.Tasks;

namespace ExportTasks
{
internal abstract partial class ItemExporter2
{
#region Fields
private ExportTaskBase _itemExport;
private readonly ItemExporter6 _itemExporter;
private Guid _exportId;
#endregion

#region Constructors
private ItemExporter2(ExportTarget exportTarget, ItemExporter6 itemExporter)
{
// Each strategy gets its own id, which tags its diagnostic errors.
_exportId = Guid.NewGuid();
_itemExporter = itemExporter;
}
#endregion

#region Methods - Private/Internal
protected internal abstract Task PrepareAsync(ExportTaskBase itemExport);
#endregion

#region Factory Methods
/// <summary>
/// Creates a strategy that is based on the type of export.
/// </summary>
/// <param name="exportTarget">The item to export.</param>
/// <param name="itemExporter">The exporter that handles the item.</param>
/// <returns>The strategy</returns>
internal static ItemExporter2 Create(ExportTarget exportTarget, ItemExporter6 itemExporter)
{
// Only Item maps to the file strategy and Folder to the folder strategy; every other item type
// falls through to the default strategy.
if (exportTarget.ItemType == SharePointListExporter.ItemType.Item)
{
  return new FileItemExporter(exportTarget, itemExporter);
}
else if (exportTarget.ItemType == SharePointListExporter.ItemType.Folder)
{
  return new FolderItemExporter(exportTarget, itemExporter);
}
else
{
  return new OtherItemExporter(exportTarget, itemExporter);
}
}
#endregion

#region Strategies
private class OtherItemExporter : ItemExporter2
{
internal OtherItemExporter(ExportTarget exportTarget, ItemExporter6 itemExporter) : base(exportTarget, itemExporter)
{
}

/// <summary>
/// Stores the task and its item for later steps; the one-millisecond delay only makes the method
/// truly asynchronous.
/// </summary>
protected internal override async Task PrepareAsync(ExportTaskBase itemExport)
{
_itemExport = itemExport;
_item = itemExport.Item;
try
{
// Task.Delay does not throw for a delay of 1, so the catch only logs errors raised in this block.
await Task.Delay(1);
}
catch (Exception ex)
{
DiagnosticLogger.GetInstance().WriteError(_exportId, StringTable.ReadText001(), StringTable.ReadText002(), ex.Message);
}
}
}

private class FolderItemExporter : ItemExporter2
{
internal FolderItemExporter(ExportTarget exportTarget, ItemExporter6 itemExporter) : base(exportTarget, itemExporter)
{
}

protected internal override async Task PrepareAsync(ExportTaskBase itemExport)
{
_itemExport = itemExport;
await Task.Delay(1);
}
}

private class FileItemExporter : ItemExporter2
{
internal FileItemExporter(ExportTarget exportTarget, ItemExporter6 itemExporter) : base(exportTarget, itemExporter)
{
}

protected internal override async Task PrepareAsync(ExportTaskBase itemExport)
{
_itemExport = itemExport;
await Task.Delay(1);
}
}
#endregion
}
/// <summary>
/// Range checks for comparable values.
/// </summary>
static class RangeExtensions
{
/// <summary>
/// Determines if the current object EX within the specified <paramref name="from"/> and <paramref name="to"/> range.
/// </summary>
/// <param name="ex">Object to be judged.</param>
/// <param name="from">Lower bound of range</param>
/// <param name="to">Upper bound of range</param>
/// <typeparam name="T">Type of object must implement IComparable.This included in primitive types(nlong, string, etc.)and, it is possible to define your own comparisons by implementing IComparable yourself.</typeparam>
/// <returns>Returns true if the object EX falls within the specified <paramref name="from"/> and <paramref name="to"/> range, otherwise false.</returns>
internal static bool IsInRange<T>(this T ex, T from, T to) where T : IComparable<T>
{
// The default range is closed-open: for from 1 and to 5, the value 1 is inside and 5 is outside.
return IsInRange<T>(ex, from, to, SharePointListExporter.Range.ClosedOpen);
}

/// <summary>
/// Determines if the current object EX within the specified <paramref name="from"/> and <paramref name="to"/> range, based on the <paramref name="evalMethod"/> method.
/// </summary>
/// <param name="ex">Object to be judged.</param>
/// <param name="from">Lower bound of range</param>
/// <param name="to">Upper bound of range</param>
/// <typeparam name="T">Type of object must implement IComparable.This included in primitive types(nlong, string, etc.)and, it is possible to define your own comparisons by implementing IComparable yourself.</typeparam>
/// <returns>Returns true if the object EX falls within the specified <paramref name="from"/> and <paramref name="to"/> range, otherwise false.</returns>
internal static bool IsInRange<T>(this T ex, T from, T to, SharePointListExporter.Range evalMethod) where T : IComparable<T>
{
// For value types the null checks are always false; they only matter for reference types such as
// string.
if (ex == null)
{
  throw new ArgumentNullException(StringTable.ReadTextAt106Length10());
}
else if (from == null)
{
  throw new ArgumentNullException(StringTable.ReadTextAt22430Length10());
}
else if (to == null)
{
 throw new ArgumentNullException(StringTable.ReadTextAt1382Length6());
}
switch (evalMethod)
{
  case SharePointListExporter.Range.Open:
   return (ex.CompareTo(from) > 0 && ex.CompareTo(to) < 0);
  case SharePointListExporter.Range.Closed:
   // !(x > 0) is the same as x <= 0, so both ends count: for 1 to 5, both 1 and 5 are inside.
   return (ex.CompareTo(from) >= 0 && !(ex.CompareTo(to) > 0));
  case SharePointListExporter.Range.OpenClosed:
   return (ex.CompareTo(from) > 0 && !(ex.CompareTo(to) > 0));
  case SharePointListExporter.Range.ClosedOpen:
   return (ex.CompareTo(from) >= 0 && ex.CompareTo(to) < 0);
  default:
   // A Range value outside the four known kinds throws instead of returning false.
   throw new ArgumentException(string.Format(StringTable.ReadTextAt25122Length56(), evalMethod), StringTable.ReadTextAt17890Length10());
}
}
}
}
