/*
 * A view that loads the details of transferred data.
 */
namespace DocumentTools
{
    public interface IDataTransferDetailsView
    {
        void LoadDataTransferredDetails();
    }
}
