using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Evdavik.Matrix
{
    public class SparseMatrix
    {
        [System.Xml.Serialization.XmlIgnore]
        public double this[string id1, string id2]
        {
            get
            {
                double val;
                if (this.m_korrelationen.TryGetValue(new Wert(id1, id2), out val)) return val;
                else return 0.0;
            }
            set
            {
                Wert wert = new Wert(id1,id2);
                if (id1==null | id2==null) {
                    throw new InvalidOperationException("SparseMatrix-Item id1 or id2 empty");
                }
                if (value == 0.0d | double.IsNaN(value))
                {
                    if(this.m_korrelationen.ContainsKey(wert)) {
                        this.m_korrelationen.Remove(wert);
                    }
                }
                else
                {
                    this.m_korrelationen[wert] = value;
                }
            }
        }

        public bool HasElement(string id1, string id2)
        {
            return m_korrelationen.ContainsKey(new Wert(id1, id2));
        }

        [XmlElement]
        public Wert[] korrelationen
        {
            get
            {
                return m_korrelationen.Select(x => new Wert(x.Key.col1, x.Key.col2) {__content__=x.Value}).ToArray();
            }
            set
            {
                m_korrelationen.Clear();
                if (value != null)
                {
                    foreach (var wert in value)
                    {
                        if (wert.col1 != null & wert.col2 != null)
                        {
                            this[wert.col1, wert.col2] = wert.__content__;
                        }
                    }
                }
            }
        }

        public void Clear()
        {
            this.m_korrelationen.Clear();
        }

        [DebuggerDisplay("[{id1}-{id2}]={value}")]
        public struct Wert
        {
            [XmlAttribute("id1")]
            public string col1;
            [XmlAttribute("id2")]
            public string col2;
            [XmlAttribute("value")]
            public double __content__;

            public Wert(string id1, string id2)
            {
                if (string.Compare(id1,id2,false)>0)
                {
                    col1 = id2;
                    col2 = id1;
                }
                else
                {
                    col1 = id1;
                    col2 = id2;
                }
            }
        }

        public class WertComparer : IEqualityComparer<Wert>,IComparer<Wert>
        {
            public int Compare(Wert rf1, Wert rf2)
            {
#if DEBUG
                Debug.Assert(string.Compare(rf1.col1, rf1.col2, false) <= 0);
                Debug.Assert(string.Compare(rf2.col1, rf2.col2, false) <= 0);
#endif
                int nResult = string.Compare(rf1.col1,rf2.col1,true);
                if (nResult == 0)
                {
                    nResult = string.Compare(rf1.col2, rf2.col2, true);
                }
                return nResult;
            }

            int IEqualityComparer<Wert>.GetHashCode(Wert rf)
            {
                return (rf.col1.ToLower() + rf.col2.ToLower()).GetHashCode();
            }

            bool IEqualityComparer<Wert>.Equals(Wert x, Wert y)
            {
                return Compare(x, y) == 0;
            }
        }
        protected Dictionary<Wert, double> m_korrelationen = new Dictionary<Wert, double>(new WertComparer());
        public SparseMatrix()
        {

        }
    }
}
