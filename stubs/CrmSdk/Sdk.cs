// Stand-in for the CRM 4.0 SDK (Microsoft.Crm.Sdk): the entity, property and value types that the
// connector calls, with no more than it uses.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace Microsoft.Crm.Sdk
{
    public class CrmAuthenticationToken
    {
        public int AuthenticationType;
        public string OrganizationName;
        public string CrmTicket;
    }

    public abstract class BusinessEntity
    {
    }

    public class DynamicEntity : BusinessEntity
    {
        public string Name;
        public PropertyCollection Properties = new PropertyCollection();
    }

    public class BusinessEntityCollection
    {
        public string EntityName;
        public BusinessEntity[] BusinessEntities;
    }

    /// <summary>A value of an attribute; its text is the value's invariant text.</summary>
    public abstract class CrmValue<T>
    {
        /// <summary>
        /// No IsNull flag is kept, so these values can't stand for a cleared attribute as the SDK's
        /// values can.
        /// </summary>
        public T Value;

        public override string ToString()
        {
            return Convert.ToString(Value, CultureInfo.InvariantCulture);
        }
    }

    public class Key : CrmValue<Guid> { }
    public class UniqueIdentifier : CrmValue<Guid> { }
    public class CrmNumber : CrmValue<int> { }
    public class CrmBoolean : CrmValue<bool> { }
    public class Picklist : CrmValue<int> { }
    public class Status : CrmValue<int> { }
    public class CrmDecimal : CrmValue<decimal> { }
    public class CrmFloat : CrmValue<double> { }
    public class CrmMoney : CrmValue<decimal> { }
    public class CrmDateTime : CrmValue<string> { }
    public class EntityNameReference : CrmValue<string> { }

    /// <summary>A reference to a record of another entity: its entity name and id.</summary>
    public class Lookup : CrmValue<Guid>
    {
        public string type;

        public Lookup()
        {
        }

        public Lookup(string type, Guid id)
        {
            this.type = type;
            Value = id;
        }
    }

    public class Owner : Lookup { }
    public class Customer : Lookup { }

    public abstract class Property
    {
        public string Name;

        internal abstract object Raw { get; }
    }

    public abstract class Property<T> : Property
    {
        public T Value;

        protected Property()
        {
        }

        protected Property(string name, T value)
        {
            Name = name;
            Value = value;
        }

        internal override object Raw
        {
            get { return Value; }
        }
    }

    public class StringProperty : Property<string> { public StringProperty(string name, string value) : base(name, value) { } }
    public class StateProperty : Property<string> { public StateProperty(string name, string value) : base(name, value) { } }
    public class KeyProperty : Property<Key> { public KeyProperty(string name, Key value) : base(name, value) { } }
    public class UniqueIdentifierProperty : Property<UniqueIdentifier> { public UniqueIdentifierProperty(string name, UniqueIdentifier value) : base(name, value) { } }
    public class CrmNumberProperty : Property<CrmNumber> { public CrmNumberProperty(string name, CrmNumber value) : base(name, value) { } }
    public class CrmBooleanProperty : Property<CrmBoolean> { public CrmBooleanProperty(string name, CrmBoolean value) : base(name, value) { } }
    public class PicklistProperty : Property<Picklist> { public PicklistProperty(string name, Picklist value) : base(name, value) { } }
    public class StatusProperty : Property<Status> { public StatusProperty(string name, Status value) : base(name, value) { } }
    public class CrmDecimalProperty : Property<CrmDecimal> { public CrmDecimalProperty(string name, CrmDecimal value) : base(name, value) { } }
    public class CrmFloatProperty : Property<CrmFloat> { public CrmFloatProperty(string name, CrmFloat value) : base(name, value) { } }
    public class CrmMoneyProperty : Property<CrmMoney> { public CrmMoneyProperty(string name, CrmMoney value) : base(name, value) { } }
    public class CrmDateTimeProperty : Property<CrmDateTime> { public CrmDateTimeProperty(string name, CrmDateTime value) : base(name, value) { } }
    public class LookupProperty : Property<Lookup> { public LookupProperty(string name, Lookup value) : base(name, value) { } }
    public class OwnerProperty : Property<Owner> { public OwnerProperty(string name, Owner value) : base(name, value) { } }
    public class CustomerProperty : Property<Customer> { public CustomerProperty(string name, Customer value) : base(name, value) { } }
    public class DynamicEntityArrayProperty : Property<DynamicEntity[]> { public DynamicEntityArrayProperty(string name, DynamicEntity[] value) : base(name, value) { } }

    /// <summary>
    /// The properties of a record by name. Reading by name gives the property's value; writing
    /// by name replaces the property.
    /// </summary>
    public class PropertyCollection : IEnumerable
    {
        private readonly Dictionary<string, Property> properties = new Dictionary<string, Property>();

        public object this[string name]
        {
            get { return properties[name].Raw; }
            // A value that is not a Property throws InvalidCastException here, whereas the SDK's
            // collection also takes a plain value and wraps it in a property itself.
            set { properties[name] = (Property)value; }
        }

        public bool Contains(string name)
        {
            return properties.ContainsKey(name);
        }

        public void Add(Property property)
        {
            if (property == null)
                throw new ArgumentNullException("property");
            properties.Add(property.Name, property);
        }

        public void Remove(string name)
        {
            properties.Remove(name);
        }

        public IEnumerator GetEnumerator()
        {
            return properties.Values.GetEnumerator();
        }
    }

    public static class CrmTypes
    {
        public static CrmBoolean CreateCrmBoolean(bool value) { return new CrmBoolean { Value = value }; }
        public static CrmDateTime CreateCrmDateTime(DateTime value) { return new CrmDateTime { Value = value.ToString("s", CultureInfo.InvariantCulture) }; }
        public static CrmDecimal CreateCrmDecimal(decimal value) { return new CrmDecimal { Value = value }; }
        public static CrmFloat CreateCrmFloat(double value) { return new CrmFloat { Value = value }; }
        public static CrmMoney CreateCrmMoney(decimal value) { return new CrmMoney { Value = value }; }
        public static CrmNumber CreateCrmNumber(int value) { return new CrmNumber { Value = value }; }
        public static Picklist CreatePicklist(int value) { return new Picklist { Value = value }; }
        public static Status CreateStatus(int value) { return new Status { Value = value }; }
        public static Key CreateKey(Guid value) { return new Key { Value = value }; }
        public static UniqueIdentifier CreateUniqueIdentifier(Guid value) { return new UniqueIdentifier { Value = value }; }
        public static Lookup CreateLookup(string type, Guid value) { return new Lookup(type, value); }
        public static Owner CreateOwner(string type, Guid value) { return new Owner { type = type, Value = value }; }
        public static Customer CreateCustomer(string type, Guid value) { return new Customer { type = type, Value = value }; }

        public static CrmBooleanProperty CreateCrmBooleanProperty(string name, CrmBoolean value) { return new CrmBooleanProperty(name, value); }
        public static CrmDateTimeProperty CreateCrmDateTimeProperty(string name, CrmDateTime value) { return new CrmDateTimeProperty(name, value); }
        public static CrmDecimalProperty CreateCrmDecimalProperty(string name, CrmDecimal value) { return new CrmDecimalProperty(name, value); }
        public static CrmFloatProperty CreateCrmFloatProperty(string name, CrmFloat value) { return new CrmFloatProperty(name, value); }
        public static CrmMoneyProperty CreateCrmMoneyProperty(string name, CrmMoney value) { return new CrmMoneyProperty(name, value); }
        public static CrmNumberProperty CreateCrmNumberProperty(string name, CrmNumber value) { return new CrmNumberProperty(name, value); }
        public static PicklistProperty CreatePicklistProperty(string name, Picklist value) { return new PicklistProperty(name, value); }
        public static StatusProperty CreateStatusProperty(string name, Status value) { return new StatusProperty(name, value); }
        public static StateProperty CreateStateProperty(string name, string value) { return new StateProperty(name, value); }
        public static StringProperty CreateStringProperty(string name, string value) { return new StringProperty(name, value); }
        public static KeyProperty CreateKeyProperty(string name, Key value) { return new KeyProperty(name, value); }
        public static UniqueIdentifierProperty CreateUniqueIdentifierProperty(string name, UniqueIdentifier value) { return new UniqueIdentifierProperty(name, value); }
        public static LookupProperty CreateLookupProperty(string name, Lookup value) { return new LookupProperty(name, value); }
        public static OwnerProperty CreateOwnerProperty(string name, Owner value) { return new OwnerProperty(name, value); }
        public static CustomerProperty CreateCustomerProperty(string name, Customer value) { return new CustomerProperty(name, value); }
    }
}
