/*
 * Shows labelled values as a checked list box inside a tool strip drop-down and returns the
 * checked values by type. Rows are built from m_list in the same order, so row index i always maps
 * to m_list[i].Value. Entries added after SetButton appear only after UpdateClient runs again, and
 * CheckedItems needs the client that SetButton creates.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evdavik.Commands
{
    public class DropDownCheckedListBox<T> : DropDownControl
    {
        protected List<KeyValuePair<string, T>> m_list;

        public List<KeyValuePair<string, T>> List
        {
            get { return m_list; }
        }

        public DropDownCheckedListBox()
        {
            m_list = new List<KeyValuePair<string, T>>();
        }

        public void Add(string label, T value)
        {
            m_list.Add(new KeyValuePair<string, T>(label, value));
        }

        protected override void CreateClient()
        {
            CheckedListBox client = new CheckedListBox();
            // One click toggles a row's check without first selecting it.
            client.CheckOnClick = true;
            client.IntegralHeight = false;
            m_client = client;

            UpdateClient();
        }

        public void UpdateClient()
        {
            if (m_client == null)
                throw new System.InvalidProgramException("call to UpdateClient before CreateClient");

            (m_client as CheckedListBox).Items.Clear();
            // Rebuilds every row from the list and shows only the labels, keeping row positions
            // aligned with list positions.
            foreach (KeyValuePair<string, T> pair in m_list)
                (m_client as CheckedListBox).Items.Add(pair.Key);
        }

        public List<T> CheckedItems
        {
            get
            {
                CheckedListBox list = (CheckedListBox)m_client;
                List<T> values = new List<T>();

                // For example, with entries (A,1), (B,2), (C,3) and rows A and C checked, the
                // result is [1, 3].
                foreach (int index in list.CheckedIndices)
                    values.Add(m_list[index].Value);

                return values;
            }
            set
            {
                CheckedListBox list = (CheckedListBox)m_client;
                // Every row is set, so values absent from the given list are unchecked. Matching
                // uses the list's Contains, which applies the default equality for T.
                for (int index = 0; index < m_list.Count; index++)
                {
                    list.SetItemChecked(index, value.Contains(m_list[index].Value));
                }
            }
        }
    }
}
