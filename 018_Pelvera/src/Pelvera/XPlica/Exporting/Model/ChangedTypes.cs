namespace Pelvera.XPlica.Exporting.Model
{
    public enum ChangedTypes
    {
        ThisWeek,
        Last7days,
        ThisMonth,
        LastWeek,
        Last14days,
        LastMonth,
        Today,
        Yesterday,
        LastNDays,
        // The change types that 039's incremental update settings dialog offers.
        Document_Arrived,
        Document_Updated,
        Document_Checked_In,
        Document_In_Use,
        Document_Metadata_Changed,
        Document_Moved,
        Document_Approval_Changed,
        Document_Rendition_Created,
        Last_Modified_Before
    }
}
