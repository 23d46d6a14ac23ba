// Stand-in for the Infragistics.Win value lists (Infragistics WinForms controls): data values with the text shown for them,
// as the grid's cells and filter drop-downs offer them.
using System;
using System.Collections;

namespace Infragistics.Win
{
    // What a grid column can take as its list of values: a ValueList or a drop-down grid.
    public interface IValueList
    {
        // The data value of the first item whose text is the given text (index receives its position, -1 when none).
        object GetValue(string text, ref int index);

        // The text shown for a data value (index receives its position, -1 when none).
        string GetText(object dataValue, ref int index);
    }

    public class ValueListItem
    {
        private string displayText;

        public ValueListItem() { }

        public ValueListItem(object dataValue) { DataValue = dataValue; }

        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; this.displayText = displayText; }

        public object DataValue { get; set; }

        // With no text of its own, an item shows its data value.
        public string DisplayText
        {
            get => displayText ?? (DataValue == null ? string.Empty : DataValue.ToString());
            set => displayText = value;
        }

        public override string ToString() => DisplayText;
    }

    public class ValueListItemsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();

        public int Count => list.Count;

        public ValueListItem this[int index] => (ValueListItem)list[index];

        public ValueListItem Add(ValueListItem item)
        {
            list.Add(item);
            return item;
        }

        public ValueListItem Add(object dataValue) => Add(new ValueListItem(dataValue));

        public ValueListItem Add(object dataValue, string displayText) => Add(new ValueListItem(dataValue, displayText));

        public void Remove(int index) => list.RemoveAt(index);

        public void Remove(ValueListItem item) => list.Remove(item);

        public void RemoveAt(int index) => list.RemoveAt(index);

        public void Clear() => list.Clear();

        public ValueListItemEnumerator GetEnumerator() => new ValueListItemEnumerator(list.GetEnumerator());

        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
    }

    public class ValueListItemEnumerator : IEnumerator
    {
        private readonly IEnumerator inner;

        internal ValueListItemEnumerator(IEnumerator inner) { this.inner = inner; }

        public ValueListItem Current => (ValueListItem)inner.Current;

        object IEnumerator.Current => inner.Current;

        public bool MoveNext() => inner.MoveNext();

        public void Reset() => inner.Reset();
    }

    public class ValueList : IValueList
    {
        public ValueList() { }

        public ValueList(string key) { Key = key; }

        public string Key { get; }

        public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();

        public object GetValue(string text, ref int index)
        {
            for (int i = 0; i < ValueListItems.Count; i++)
            {
                if (string.Equals(ValueListItems[i].DisplayText, text, StringComparison.CurrentCultureIgnoreCase))
                {
                    index = i;
                    return ValueListItems[i].DataValue;
                }
            }
            index = -1;
            return null;
        }

        public string GetText(object dataValue, ref int index)
        {
            for (int i = 0; i < ValueListItems.Count; i++)
            {
                if (Equals(ValueListItems[i].DataValue, dataValue) || (ValueListItems[i].DataValue != null && dataValue != null
                    && ValueListItems[i].DataValue.ToString() == dataValue.ToString()))
                {
                    index = i;
                    return ValueListItems[i].DisplayText;
                }
            }
            index = -1;
            return null;
        }
    }

    public class ValueListsCollection
    {
        private readonly ArrayList list = new ArrayList();

        public ValueList this[string key]
        {
            get
            {
                foreach (ValueList v in list)
                    if (string.Equals(v.Key, key, StringComparison.OrdinalIgnoreCase)) return v;
                throw new ArgumentException("Key not found: " + key);
            }
        }

        public ValueList Add(string key)
        {
            foreach (ValueList v in list)
                if (string.Equals(v.Key, key, StringComparison.OrdinalIgnoreCase)) throw new ArgumentException("Key already exists: " + key);
            var added = new ValueList(key);
            list.Add(added);
            return added;
        }

        public void Clear() => list.Clear();
    }
}
