/*
 * Adds a parent category reference and an icon URL to the shared item fields.
 */
namespace Elnerex.Wildcat.RestClient
{
    public interface IMftCategoryData: IMftData
    {
        string ParentCategoryItemRef { get; }
        string CategoryIconUrl { get; }
    }
}
