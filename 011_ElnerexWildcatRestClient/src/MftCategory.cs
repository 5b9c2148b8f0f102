/*
 * Category item built by copying its parent reference and icon URL from category data, with
 * IconUrl using the category icon.
 */
namespace Elnerex.Wildcat.RestClient
{
  public class MftCategory : MftItem, IMftCategoryData
  {
    public MftCategory(IMftCategoryData item) : base(item)
    {
      ParentCategoryItemRef = item.ParentCategoryItemRef;
      CategoryIconUrl = item.CategoryIconUrl;
    }

    public string ParentCategoryItemRef { get; internal set; }

    public string CategoryIconUrl { get; internal set; }

    #region Browser Members

    public override string IconUrl { get { return CategoryIconUrl; } }

    #endregion Browser Members
  }
}
