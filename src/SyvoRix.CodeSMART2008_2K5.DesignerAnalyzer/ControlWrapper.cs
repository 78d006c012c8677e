/*
 * Exposes a caller-built list of named property values as the properties of a single object, so a
 * property editor can show and edit them. Each PropertyWrapper pairs a descriptor taken from a
 * real control type with a separate value. GetProperties wraps each entry in a ValueDescriptor,
 * which reads and writes that stored value and never the control itself.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    /// <summary>
    /// One standard property of a control: the property and the value chosen for it.
    /// </summary>
    internal class PropertyWrapper
    {
        public readonly PropertyDescriptor Property;
        /// <summary>
        /// Holds the value shown and edited; ValueDescriptor.SetValue overwrites it.
        /// </summary>
        public object Value;

        public PropertyWrapper(PropertyDescriptor property, object value)
        {
            Property = property;
            Value = value;
        }
    }

    /// <summary>
    /// The standard properties collected for one control type, shown in a PropertyGrid as the
    /// properties of this object.
    /// </summary>
    internal class ControlWrapper : CustomTypeDescriptor
    {
        /// <summary>
        /// Kinds of the rows of the team database's CtlFolders table.
        /// </summary>
        internal enum ControlKind
        {
            ckCommonControl = 1
        }

        private readonly List<PropertyWrapper> m_properties = new List<PropertyWrapper>();

        public void Clear()
        {
            m_properties.Clear();
        }

        public void Add(PropertyWrapper property)
        {
            // Removing first keeps names unique: adding "Text" twice leaves only the later entry,
            // placed at the end of the list.
            Remove(property.Property.Name);
            m_properties.Add(property);
        }

        public void Remove(string name)
        {
            // The match is exact and case-sensitive; an absent name removes nothing.
            m_properties.RemoveAll(p => p.Property.Name == name);
        }

        public override string GetClassName()
        {
            return typeof(ControlWrapper).FullName;
        }

        public override object GetPropertyOwner(PropertyDescriptor pd)
        {
            // The descriptors ignore the component argument, so returning this wrapper is enough.
            return this;
        }

        public override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // The attribute filter is ignored; every stored property is returned.
            return GetProperties();
        }

        public override PropertyDescriptorCollection GetProperties()
        {
            // Fresh descriptors are built on each call but wrap the same PropertyWrapper objects,
            // so an edit through one collection shows in the next.
            List<PropertyDescriptor> descriptors = new List<PropertyDescriptor>();
            foreach (PropertyWrapper property in m_properties)
                descriptors.Add(new ValueDescriptor(property));
            return new PropertyDescriptorCollection(descriptors.ToArray());
        }

        private class ValueDescriptor : PropertyDescriptor
        {
            private readonly PropertyWrapper m_property;

            /// <summary>
            /// The base constructor copies the original descriptor's name and attributes.
            /// </summary>
            public ValueDescriptor(PropertyWrapper property) : base(property.Property)
            {
                m_property = property;
            }

            public override Type ComponentType { get { return typeof(ControlWrapper); } }
            public override bool IsReadOnly { get { return false; } }
            public override Type PropertyType { get { return m_property.Property.PropertyType; } }
            public override bool CanResetValue(object component) { return false; }
            public override void ResetValue(object component) { }
            /// <summary>
            /// Returning true treats every value as differing from its default.
            /// </summary>
            public override bool ShouldSerializeValue(object component) { return true; }
            public override object GetValue(object component) { return m_property.Value; }
            /// <summary>
            /// OnValueChanged notifies handlers registered through AddValueChanged.
            /// </summary>
            public override void SetValue(object component, object value) { m_property.Value = value; OnValueChanged(component, EventArgs.Empty); }
        }
    }
}
