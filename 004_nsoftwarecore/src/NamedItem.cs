/*
 * Holds one named entry as six text buffers (name, value, type, prefix, content, description),
 * five flags and two integers, plus a changed flag that records edits. Each constructor and every
 * setter except SetContent leaves changed true. SetContent is the one path that can clear it, so
 * IsChanged reads false only after non-empty content was stored and no other setter has run since.
 * The five constructors differ only in which of name, value, type and optional they fill.
 */
using System;

namespace nsoftware.core
{
  /// <summary>
  /// Named item with flags; every setter but content marks it changed, and every constructor starts
  /// it as changed and enabled.
  /// </summary>
  internal class NamedItem : Object, ICloneable
  {
    public NamedItem() {
      changed = true;
      encoded = false;
      kind = 0;
      optional = false;
      hidden = false;
      enabled = true;
      position = 0;
    }

    /// <summary>
    /// This takes the same defaults as the parameterless constructor and fills only name and value.
    /// Type, prefix, content and description keep the buffers created with the object.
    /// </summary>
    public NamedItem(String itemName, String itemValue) {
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

    public NamedItem(String itemName, String itemValue, String itemType) {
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

    /// <summary>
    /// This overload sets optional instead of type. A call with three strings picks the type
    /// overload, and a call with two strings and a Boolean picks this one.
    /// </summary>
    public NamedItem(String itemName, String itemValue, Boolean isOptional) {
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

    public NamedItem(String itemName, String itemValue, String itemType, Boolean isOptional) {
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

    /// <summary>
    /// This is true from construction until SetContent gets non-empty text. For example,
    /// SetContent("abc") makes LengthOf return 3, so this returns false until SetName or any other
    /// setter runs again.
    /// </summary>
    public Boolean IsChanged() {
      return changed;
    }

    public String GetPrefix() {
      return prefix.a();
    }

    public String GetItemType() {
      return type.a();
    }

    public String GetValue() {
      return value.a();
    }

    public Boolean IsEncoded() {
      return encoded;
    }

    public int GetKind() {
      return kind;
    }

    public String GetName() {
      return name.a();
    }

    public Boolean IsOptional() {
      return optional;
    }

    public String GetContent() {
      return content.a();
    }

    public Boolean IsHidden() {
      return hidden;
    }

    public Boolean IsEnabled() {
      return enabled;
    }

    public int GetPosition() {
      return position;
    }

    public String GetDescription() {
      return description.a();
    }

    public void SetPrefix(String text) {
      changed = true;
      prefix.j(text);
    }

    public void SetItemType(String text) {
      changed = true;
      type.j(text);
    }

    public void SetValue(String text) {
      changed = true;
      value.j(text);
    }

    public void SetEncoded(Boolean flag) {
      changed = true;
      encoded = flag;
    }

    public void SetKind(int number) {
      changed = true;
      kind = number;
    }

    public void SetName(String text) {
      changed = true;
      name.j(text);
    }

    public void SetOptional(Boolean flag) {
      changed = true;
      optional = flag;
    }

    public void SetContent(String text) {
      // Changed is set only when the new content is empty, and text.Length throws on null, so
      // content can never be set to null.
      changed = LengthOf(text) == 0;
      // The flag is worked out before the buffer is written. A null text therefore throws inside
      // LengthOf, and both changed and the old content stay as they were.
      content.j(text);
    }

    public void SetHidden(Boolean flag) {
      changed = true;
      hidden = flag;
    }

    public void SetEnabled(Boolean flag) {
      changed = true;
      enabled = flag;
    }

    public void SetPosition(int number) {
      changed = true;
      position = number;
    }

    public void SetDescription(String text) {
      changed = true;
      description.j(text);
    }

    /// <summary>
    /// Throws on null rather than returning zero.
    /// </summary>
    public int LengthOf(String text) {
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
    /// <summary>
    /// Each buffer is created with the object, so a getter never dereferences null, even for a
    /// field that no constructor or setter has filled.
    /// </summary>
    private ibr30dr prefix = new ibr30dr();
    private ibr30dr type = new ibr30dr();
    private ibr30dr value = new ibr30dr();
    private ibr30dr name = new ibr30dr();
    private ibr30dr content = new ibr30dr();
    private ibr30dr description = new ibr30dr();
  }
}
