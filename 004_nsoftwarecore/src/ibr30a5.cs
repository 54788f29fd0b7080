using System;

namespace nsoftware.core
{
  /// <summary>
  /// Holder for one folder entry's strings plus an integer kind; each string lives in its own
  /// ibr30dr buffer.
  /// </summary>
  internal class ibr30a5
  {
    public ibr30a5() {
      kind = 0;
    }

    public String b() {
      return name.a();
    }

    public String d() {
      return path.a();
    }

    public String e() {
      return title.a();
    }

    public String f() {
      return owner.a();
    }

    public String h() {
      return comment.a();
    }

    public String c() {
      return extra.a();
    }

    public int g() {
      return kind;
    }

    public void c(String value) {
      name.j(value);
    }

    public void d(String value) {
      path.j(value);
    }

    public void a(String value) {
      title.j(value);
    }

    public void e(String value) {
      owner.j(value);
    }

    public void b(String value) {
      comment.j(value);
    }

    public void f(String value) {
      extra.j(value);
    }

    public void a(int value) {
      kind = value;
    }

    /// <summary>
    /// MemberwiseClone is shallow, so the copy shares the same ibr30dr buffers and a setter on
    /// either object changes both.
    /// </summary>
    public Object a() {
        return this.MemberwiseClone();
    }


    private int kind;
    private ibr30dr name = new ibr30dr();
    private ibr30dr path = new ibr30dr();
    private ibr30dr title = new ibr30dr();
    private ibr30dr owner = new ibr30dr();
    private ibr30dr comment = new ibr30dr();
    private ibr30dr extra = new ibr30dr();
  }
}
