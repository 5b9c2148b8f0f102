/*
 * Abstract base for catalogue items that copies the shared reference, name and type from item data
 * once, at construction. Subclasses supply IconUrl.
 */
namespace Elnerex.Wildcat.RestClient
{
  public abstract class MftItem : IMftData
  {
    protected MftItem(IMftData item)
    {
      ItemRef = item.ItemRef;
      Name = item.Name;
      ItemType = item.ItemType;
    }

    public string ItemRef { get; internal set; }

    public string Name { get; internal set; }

    public string ItemType { get; internal set; }

    #region Browser Members

    public abstract string IconUrl { get; }

    #endregion Browser Members
  }
}
