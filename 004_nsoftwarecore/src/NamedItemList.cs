/*
 * Keeps a list of NamedItem entries and a current index. Every name, description and content
 * getter or setter acts on the entry at that index, so the index must be set, or AddItem called,
 * first. SetIndex stores any value just as given.
 */
using System;

using nsoftware.core.j2cs;

namespace nsoftware.core
{
  /// <summary>
  /// Indexed list of NamedItem items; the getters and setters act on the item at the current index,
  /// which must be in range first.
  /// </summary>
  internal class NamedItemList : Object, ICloneable
  {
    public NamedItemList() {
      index = 0;
    }

    public int GetCount() {
      return items.a();
    }

    public int GetIndex() {
      return index;
    }

    public String GetName() {
      NamedItem item = (NamedItem)items.d(index);
      return item.GetName();
    }

    public String GetDescription() {
      NamedItem item = (NamedItem)items.d(index);
      return item.GetDescription();
    }

    public String GetContent() {
      NamedItem item = (NamedItem)items.d(index);
      return item.GetContent();
    }

    public void SetCount(int count) {
      // Adds fresh NamedItem entries while the list is shorter than count; going from 2 to 5 adds
      // three.
      while (items.a() < count)
      {
        items.Add(new NamedItem());
      }
      items.a(count);
    }

    public void SetIndex(int value) {
      index = value;
    }

    public void SetName(String value) {
      NamedItem item = (NamedItem)items.d(index);
      item.SetName(value);
    }

    public void SetDescription(String value) {
      NamedItem item = (NamedItem)items.d(index);
      item.SetDescription(value);
    }

    public void SetContent(String value) {
      NamedItem item = (NamedItem)items.d(index);
      item.SetContent(value);
    }

    public void AddItem() {
      SetCount(items.a() + 1);
      index = items.a() - 1;
    }

    /// <summary>
    /// MemberwiseClone copies the items reference, so the clone and this object share one list;
    /// only index is the clone's own.
    /// </summary>
    public Object Clone() {
        return this.MemberwiseClone();
    }


    private int index;
    private ibr30b items = new ibr30b();
  }
}
