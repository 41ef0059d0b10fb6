// Stand-in for SQLiteNetExtensions (not served): the relationship attributes that SPOT.Mobile.Client.Core's entities carry.
using System;
using SQLite;

namespace SQLiteNetExtensions.Attributes
{
    public enum CascadeOperation
    {
        CascadeInsert
    }

    // A relationship is not a column: sqlite-net skips the property.
    [AttributeUsage(AttributeTargets.Property)]
    public abstract class RelationshipAttribute : IgnoreAttribute
    {
        public CascadeOperation CascadeOperations { get; set; }
    }

    public class OneToOneAttribute : RelationshipAttribute
    {
        public OneToOneAttribute(string foreignKey = null) { }
    }

    public class OneToManyAttribute : RelationshipAttribute
    {
    }

    // The property is kept as JSON text in the string column named by textProperty.
    public class TextBlobAttribute : RelationshipAttribute
    {
        public TextBlobAttribute(string textProperty)
        {
            TextProperty = textProperty;
        }

        public string TextProperty { get; private set; }
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class ForeignKeyAttribute : IndexedAttribute
    {
        public ForeignKeyAttribute(Type foreignType) { }
    }
}
