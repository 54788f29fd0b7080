using System;

namespace nsoftware.core
{
  /// <summary>
  /// Named item with flags; every setter but content marks it changed, and every constructor starts
  /// it as changed and enabled.
  /// </summary>
  internal class ibr30bz : Object, ICloneable
  {
    public ibr30bz() {
      changed = true;
      encoded = false;
      kind = 0;
      optional = false;
      hidden = false;
      enabled = true;
      position = 0;
    }

    public ibr30bz(String itemName, String itemValue) {
      changed = true;
      name.j(itemName);
      value.j(itemValue);
      encoded = false;
      kind = 0;
      optional = false;
      hidden = false;
      enabled = true;
      position = 0;
    }

    public ibr30bz(String itemName, String itemValue, String itemType) {
      changed = true;
      name.j(itemName);
      value.j(itemValue);
      type.j(itemType);
      encoded = false;
      kind = 0;
      optional = false;
      hidden = false;
      enabled = true;
      position = 0;
    }

    public ibr30bz(String itemName, String itemValue, Boolean isOptional) {
      changed = true;
      name.j(itemName);
      value.j(itemValue);
      optional = isOptional;
      encoded = false;
      kind = 0;
      hidden = false;
      enabled = true;
      position = 0;
    }

    public ibr30bz(String itemName, String itemValue, String itemType, Boolean isOptional) {
      changed = true;
      name.j(itemName);
      value.j(itemValue);
      type.j(itemType);
      optional = isOptional;
      encoded = false;
      kind = 0;
      hidden = false;
      enabled = true;
      position = 0;
    }

    public Boolean b() {
      return changed;
    }

    public String e() {
      return prefix.a();
    }

    public String a() {
      return type.a();
    }

    public String c() {
      return value.a();
    }

    public Boolean i() {
      return encoded;
    }

    public int h() {
      return kind;
    }

    public String k() {
      return name.a();
    }

    public Boolean j() {
      return optional;
    }

    public String d() {
      return content.a();
    }

    public Boolean g() {
      return hidden;
    }

    public Boolean m() {
      return enabled;
    }

    public int l() {
      return position;
    }

    public String f() {
      return description.a();
    }

    public void d(String text) {
      changed = true;
      prefix.j(text);
    }

    public void g(String text) {
      changed = true;
      type.j(text);
    }

    public void a(String text) {
      changed = true;
      value.j(text);
    }

    public void a(Boolean flag) {
      changed = true;
      encoded = flag;
    }

    public void a(int number) {
      changed = true;
      kind = number;
    }

    public void e(String text) {
      changed = true;
      name.j(text);
    }

    public void c(Boolean flag) {
      changed = true;
      optional = flag;
    }

    public void f(String text) {
      // Changed is set only when the new content is empty, and text.Length throws on null, so
      // content can never be set to null.
      changed = c(text) == 0;
      content.j(text);
    }

    public void b(Boolean flag) {
      changed = true;
      hidden = flag;
    }

    public void d(Boolean flag) {
      changed = true;
      enabled = flag;
    }

    public void b(int number) {
      changed = true;
      position = number;
    }

    public void b(String text) {
      changed = true;
      description.j(text);
    }

    /// <summary>
    /// Throws on null rather than returning zero.
    /// </summary>
    public int c(String text) {
        return text.Length;
    }

    /// <summary>
    /// Shallow copy that shares the string buffers.
    /// </summary>
    public Object Clone() {
        return this.MemberwiseClone();
    }


    private Boolean changed;
    private Boolean encoded;
    private Boolean optional;
    private Boolean hidden;
    private Boolean enabled;
    private int kind;
    private int position;
    private ibr30dr prefix = new ibr30dr();
    private ibr30dr type = new ibr30dr();
    private ibr30dr value = new ibr30dr();
    private ibr30dr name = new ibr30dr();
    private ibr30dr content = new ibr30dr();
    private ibr30dr description = new ibr30dr();
  }
}
