using System;

namespace nsoftware.core
{
  /// <summary>
  /// One SharePoint group: its id, name, description, owner login, default login and new name,
  /// each in its own ibr30dr buffer, plus the owner type (0 a user, else a group).
  /// </summary>
  internal class GroupInfo
  {
    public GroupInfo() {
      ownerType = 0;
    }

    public String GetDefaultLogin() {
      return defaultLogin.a();
    }

    public String GetDescription() {
      return description.a();
    }

    public String GetId() {
      return id.a();
    }

    public String GetName() {
      return name.a();
    }

    public String GetOwnerLogin() {
      return ownerLogin.a();
    }

    public String GetNewName() {
      return newName.a();
    }

    public int GetOwnerType() {
      return ownerType;
    }

    public void SetDefaultLogin(String value) {
      defaultLogin.j(value);
    }

    public void SetDescription(String value) {
      description.j(value);
    }

    public void SetId(String value) {
      id.j(value);
    }

    public void SetName(String value) {
      name.j(value);
    }

    public void SetOwnerLogin(String value) {
      ownerLogin.j(value);
    }

    public void SetNewName(String value) {
      newName.j(value);
    }

    public void SetOwnerType(int value) {
      ownerType = value;
    }

    /// <summary>
    /// MemberwiseClone is shallow, so the copy shares the same ibr30dr buffers and a setter on
    /// either object changes both.
    /// </summary>
    public Object Clone() {
        return this.MemberwiseClone();
    }


    private int ownerType;
    private ibr30dr defaultLogin = new ibr30dr();
    private ibr30dr description = new ibr30dr();
    private ibr30dr id = new ibr30dr();
    private ibr30dr name = new ibr30dr();
    private ibr30dr ownerLogin = new ibr30dr();
    private ibr30dr newName = new ibr30dr();
  }
}
