/*
 * Extends ICollection<TItem> with bulk add and remove that accept a non-generic IEnumerable of
 * untyped items.
 */
using System.Collections.Generic;

namespace ComponentOwl.Samples.Collections {
    public interface IExtendedCollection<TItem> : ICollection<TItem> {
        void AddRange(System.Collections.IEnumerable items);

        void RemoveRange(System.Collections.IEnumerable items);
    }
}
