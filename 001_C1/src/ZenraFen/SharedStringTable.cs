/*
 * Stores each distinct string once, keyed by its insertion index, while counting every string
 * added, and reads or writes that table and total as one record.
 */
using System.Collections;
namespace C1.ZenraFen
{
    class SharedStringTable : SortedList
    {
        int _total = 0;

        public override void Clear()
        {
            _total = 0;
            base.Clear();
        }

        /// <summary>
        /// Ignoring key/value pairs leaves Add(string) as the only way entries get in.
        /// </summary>
        public override void Add(object key, object value)
        {
            // don't do anything here
        }

        // add a string to the string table
        public void Add(string value)
        {
            _total ++;
            // Keys run 0..Count-1, which lets Save fetch strings with this[i].
            if (! base.ContainsValue(value))
                base.Add(base.Count, value);
        }

        internal void Load(BiffReader br)
        {
            _total = br.ReadInt32();	// # strings referenced in the file
            int count = br.ReadInt32();	// # unique strings in the table
            for (int i = 0; i < count; i++)
            {
                string s = br.ReadString();
                Add(s);
            }
        }

        internal void Save(BiffWriter bw)
        {
            bw.Open(BiffCode.SST);
            bw.Write(_total);
            // The total comes before the unique count here, the same order Load reads them.
            bw.Write(this.Count);
            for (int i = 0; i < this.Count; i++)
                bw.Write((string)this[i]);
            bw.Close();
        }
    }
}
