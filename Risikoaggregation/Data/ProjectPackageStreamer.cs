using System.IO;
using System.Xml.Serialization;
using Evdavik.BasicApp;

namespace Risikoaggregation.Data
{
    /// <summary>
    /// Reads and writes a ProjectPackage as XML for the DocumentHandler. A new package holds one
    /// project.
    /// </summary>
    public class ProjectPackageStreamer : DocumentStreamer
    {
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(ProjectPackage));

        public override object DoFileNew()
        {
            var pp = new ProjectPackage();
            pp.AddProjekt(new Project(pp.NewProjektName(), null));
            return pp;
        }

        public override object DoFileRead(Stream str, IBaseStream file)
        {
            return serializer.Deserialize(str);
        }

        public override void DoFileWrite(object document, Stream str, string filename)
        {
            serializer.Serialize(str, document);
        }
    }
}
