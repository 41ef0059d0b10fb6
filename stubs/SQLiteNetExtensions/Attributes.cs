// Stand-in for SQLiteNetExtensions (not served): the relationship attributes that SPOT.Mobile.Client.Core's entities carry.
using System;
using SQLite;

namespace SQLiteNetExtensions.Attributes
{
    [Flags]
    public enum CascadeOperation
    {
        None = 0,
        CascadeRead = 1,
        CascadeInsert = 2,
        CascadeDelete = 4,
        All = CascadeRead | CascadeInsert | CascadeDelete
    }

    // A relationship is not a column: sqlite-net skips the property.
    [AttributeUsage(AttributeTargets.Property)]
    public abstract class RelationshipAttribute : IgnoreAttribute
    {
        protected RelationshipAttribute(string foreignKey = null, string inverseProperty = null)
        {
            ForeignKey = foreignKey;
            InverseProperty = inverseProperty;
        }

        public string ForeignKey { get; private set; }
        public string InverseProperty { get; private set; }
        public CascadeOperation CascadeOperations { get; set; }
    }

    public class OneToOneAttribute : RelationshipAttribute
    {
        public OneToOneAttribute(string foreignKey = null, string inverseProperty = null) : base(foreignKey, inverseProperty) { }
    }

    public class OneToManyAttribute : RelationshipAttribute
    {
        public OneToManyAttribute(string inverseForeignKey = null, string inverseProperty = null) : base(inverseForeignKey, inverseProperty) { }
    }

    // The property is kept as JSON text in the string column named by textProperty.
    public class TextBlobAttribute : RelationshipAttribute
    {
        public TextBlobAttribute(string textProperty) : base(null, null)
        {
            TextProperty = textProperty;
        }

        public string TextProperty { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ForeignKeyAttribute : IndexedAttribute
    {
        public ForeignKeyAttribute(Type foreignType)
        {
            ForeignType = foreignType;
        }

        public Type ForeignType { get; private set; }
    }
}
