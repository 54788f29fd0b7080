using System;

using nsoftware.core.j2cs;

namespace nsoftware.core
{
  /// <summary>
  /// Indexed list of ibr30bz items; the getters and setters act on the item at the current index,
  /// which must be in range first.
  /// </summary>
  internal class ibr30b7 : Object, ICloneable
  {
    public ibr30b7() {
      index = 0;
    }

    public int d() {
      return items.a();
    }

    public int e() {
      return index;
    }

    public String a() {
      ibr30bz item = (ibr30bz)items.d(index);
      return item.k();
    }

    public String b() {
      ibr30bz item = (ibr30bz)items.d(index);
      return item.f();
    }

    public String f() {
      ibr30bz item = (ibr30bz)items.d(index);
      return item.d();
    }

    /// <summary>
    /// Grows the list with fresh items until it holds count, then hands count to the list, so one
    /// call can both grow and shrink it.
    /// </summary>
    public void a(int count) {
      while (items.a() < count)
      {
        items.Add(new ibr30bz());
      }
      items.a(count);
    }

    public void b(int value) {
      index = value;
    }

    public void b(String value) {
      ibr30bz item = (ibr30bz)items.d(index);
      item.e(value);
    }

    public void c(String value) {
      ibr30bz item = (ibr30bz)items.d(index);
      item.b(value);
    }

    public void a(String value) {
      ibr30bz item = (ibr30bz)items.d(index);
      item.f(value);
    }

    /// <summary>
    /// Appends one empty item and selects it, so the next setters fill the new entry.
    /// </summary>
    public void c() {
      a(items.a() + 1);
      index = items.a() - 1;
    }

    /// <summary>
    /// Shallow copy: both objects share the same items list.
    /// </summary>
    public Object Clone() {
        return this.MemberwiseClone();
    }


    private int index;
    private ibr30b items = new ibr30b();
  }
}
