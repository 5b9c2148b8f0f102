/*
 * Holds the fields common to items: a reference, a name and an item type.
 */
namespace Elnerex.Wildcat.RestClient
{
    public interface IMftData
    {
        string ItemRef { get; }
        string Name { get; }
        string ItemType { get; }
    }
}
