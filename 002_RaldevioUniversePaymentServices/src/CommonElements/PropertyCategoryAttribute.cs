using System;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// Category (a number or a category enum value) under which a transfer property is grouped.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property, AllowMultiple = true, Inherited = true)]
    public class PropertyCategoryAttribute : Attribute
    {
        public PropertyCategoryAttribute(object category)
        {
        }
    }
}
