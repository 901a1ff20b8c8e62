/*
 * Stores a distribution as histogram clusters for XML serialization. Each verteilungscluster holds
 * a relative frequency, bounds and a center. verteilung is built either from one constant, as a
 * single point cluster, or from samples, as equal-width clusters over the finite range. A width of
 * 0 and a lower bound equal to the upper bound mark the point cases.
 */
using System.Xml.Serialization;
using System.Linq;
namespace Risikoaggregation.Data
{
    public class verteilungscluster
    {
        [XmlAttribute("frequence")]
        public float frequence;
        [XmlAttribute("from")]
        public float lowerlimit;
        [XmlAttribute("to")]
        public float upperlimit;
        [XmlAttribute("center")]
        public float center;
        public verteilungscluster()
        {

        }
        public verteilungscluster(float frequence, float lowerlimit, float upperlimit)
        {
            this.frequence = frequence;
            this.lowerlimit = lowerlimit;
            this.upperlimit = upperlimit;
        }
        /// <summary>
        /// center is 0 unless set, as after the three-argument constructor, so only an explicit NaN
        /// makes this false.
        /// </summary>
        public bool IsValidCenter { get { return !float.IsNaN(center); } }
        public bool IsDiscrete { get { return lowerlimit == upperlimit; } }
    }
    public class verteilung
    {
        public const int cluster_number = 100;
        public string Name { get; set; }
        
        [XmlElement]
        public verteilungscluster[] cluster;
        [XmlAttribute("clusterwidth")]
        public float DefaultClusterWidth;
        public verteilung()
        {
        }
        /// <summary>
        /// Leaves DefaultClusterWidth and center at 0, so IsDiscrete is true.
        /// </summary>
        public verteilung(string name, double constantvalue)
        {
            this.Name = name;
            cluster = new verteilungscluster[1];
            cluster[0] = new verteilungscluster(1, (float)constantvalue, (float)constantvalue);
        }
        /// <summary>
        /// Histogram of cluster_number equal clusters between the smallest and the largest finite
        /// value, with relative frequencies. Unless sortiert, the given array is sorted in place;
        /// it is not kept. All values equal gives one cluster as for a constant value.
        /// </summary>
        public verteilung(string name, double[] values, bool sortiert)
        {
            this.Name = name;
            if (!sortiert)
                System.Array.Sort(values);
            // Array.Sort puts NaN first, then negative infinity, so skipping from the front
            // removes both and the back loop removes positive infinity.
            int von = 0, bis = values.Length - 1;
            while (von <= bis && (double.IsNaN(values[von]) || double.IsInfinity(values[von]))) von++;
            while (bis >= von && double.IsInfinity(values[bis])) bis--;
            // No finite values gives one NaN cluster; all equal gives one point cluster, both with
            // frequency 1 and width 0.
            if (von > bis || values[von] == values[bis])
            {
                double wert = von > bis ? double.NaN : values[von];
                cluster = new verteilungscluster[] { new verteilungscluster(1, (float)wert, (float)wert) { center = (float)wert } };
                return;
            }
            // Example min 0, max 50: breite 0.5, cluster i covers [0.5i, 0.5(i+1)).
            double min = values[von], breite = (values[bis] - min) / cluster_number;
            DefaultClusterWidth = (float)breite;
            cluster = new verteilungscluster[cluster_number];
            int k = von;
            for (int i = 0; i < cluster_number; i++)
            {
                double grenze = i == cluster_number - 1 ? values[bis] : min + (i + 1) * breite;
                int anzahl = 0;
                // The last cluster ends at the maximum and takes all remaining values, so the
                // maximum itself is counted.
                while (k <= bis && (values[k] < grenze || i == cluster_number - 1))
                {
                    anzahl++;
                    k++;
                }
                // Divides by the full length including skipped non-finite values, so 2 NaN among
                // 100 leave frequencies summing to 0.98.
                cluster[i] = new verteilungscluster((float)anzahl / values.Length, (float)(min + i * breite), (float)grenze)
                {
                    center = (float)(min + (i + 0.5) * breite)
                };
            }
        }
        [XmlIgnore]
        public bool IsDiscrete { get { return DefaultClusterWidth == 0; } }
        /// <summary>
        /// False for the all-NaN case, whose center is NaN.
        /// </summary>
        [XmlIgnore]
        public bool IsEquidistant { get { return cluster.All(x => x.IsValidCenter); } }
       
    }
}
