/// <summary>
/// Setting for whether requests include the forms-auth accepted header.
/// </summary>
public interface IFormsAuthSettings
{
    bool IncludeFormsAuthAcceptedHeader { get; set; }
}
