using Destiny.Data;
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
        public bool IsValidCenter { get { return !float.IsNaN(center); } }
        /// <summary>
        /// A cluster with equal limits stands for one point value.
        /// </summary>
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
        /// Builds a single-cluster distribution that holds the whole frequency 1 at one point, with
        /// lower and upper limit equal.
        /// </summary>
        public verteilung(string name, double constantvalue)
        {
            this.Name = name;
            cluster = new verteilungscluster[1];
            cluster[0] = new verteilungscluster(1, (float)constantvalue, (float)constantvalue);
        }
        /// <summary>
        /// True only while DefaultClusterWidth is exactly 0, as it is when the constant-value
        /// constructor leaves it unset.
        /// </summary>
        [XmlIgnore]
        public bool IsDiscrete { get { return DefaultClusterWidth == 0; } }
        /// <summary>
        /// True only if every cluster has a non-NaN center. A fresh cluster's center is 0, which
        /// counts as valid.
        /// </summary>
        [XmlIgnore]
        public bool IsEquidistant { get { return cluster.All(x => x.IsValidCenter); } }
       
    }
}
