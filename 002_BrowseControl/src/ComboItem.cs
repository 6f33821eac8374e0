/*
 * Pairs an integer value with display text for a combo box; ToString returns the text, so the list
 * shows it.
 */
namespace BrowseControl
{

	public class ComboItem
	{
		//This class is used to represent a combo box item, where the Value and strItem combo's listed values.
		public int Value;
		public string strItem;

		public ComboItem(int Tag, string Item)
		{
			Value = Tag;
			strItem = Item;
		}
		public override string ToString()
		{
			return strItem;
		}
	}
}
