/*
 * Orders tags by name using culture-invariant comparison, with one shared instance for sorting.
 */
using OpcUaSimApi.Base;
using System;
using System.Collections.Generic;

namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// Compares tag names.
    /// </summary>
    internal sealed class TagNameComparer : IComparer<ITag>
    {
        public static TagNameComparer Instance { get; } = new TagNameComparer();

        public int Compare(ITag lhs, ITag rhs)
        {
            // Invariant culture keeps the order independent of machine locale; a null name sorts
            // first.
            return string.Compare(lhs.Name, rhs.Name, StringComparison.InvariantCulture);
        }
    }
}
