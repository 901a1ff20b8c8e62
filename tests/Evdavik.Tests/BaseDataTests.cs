/*
 * Exercises the document model end to end: an extension registers member specifications on a
 * DocTemplate, and an XMLBasedDocument built on that template exposes the members through its
 * string indexer. SaveData, Save, Load and LoadData carry the members through XML. The helpers
 * give every document the same extension instance, so its AfterLoadData hook keeps the
 * DocExtension of the latest load for path queries. Further tests cover a computed member and an
 * obsolete member read from older XML.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;
using Evdavik.BaseData;
using Xunit;

namespace Evdavik.Tests
{
    public class BaseDataTests
    {
        public class Anschrift
        {
            public string Ort;
            public int Plz;
            public List<string> Zeilen = new List<string>();
        }

        /// <summary>
        /// Declares four members: a string that is not auto-created, an Anschrift object, a list of
        /// Anschrift, and a computed length of Name.
        /// </summary>
        class AdressExtension : Extension
        {
            public DocExtension Loaded;

            public AdressExtension()
            {
                AddSpecification(new MemberSpecification("Name", typeof(string)) { AutoCreate = false });
                AddSpecification(new MemberSpecification("Anschrift", typeof(Anschrift)));
                AddSpecification(new MemberSpecification("Filialen", typeof(List<Anschrift>)));
                // The lambda casts Name to string, so Name must be set before NameLaenge is read.
                AddSpecification(new ComputedMemberSpecification<int>("NameLaenge", d => ((string)d["Name"]).Length));
            }

            public override void AfterLoadData(DocExtension de)
            {
                Loaded = de;
            }
        }

        static XMLBasedDocument NewDocument(AdressExtension ext)
        {
            DocTemplate t = new DocTemplate();
            t.RegisterExtension(ext);
            return new XMLBasedDocument(t);
        }

        /// <summary>
        /// Copies doc into a fresh document: SaveData runs before Save, the stream is rewound
        /// before Load, and LoadData follows Load. The name given to Load becomes DocumentName.
        /// </summary>
        static XMLBasedDocument SavedAndLoaded(XMLBasedDocument doc, AdressExtension ext)
        {
            doc.SaveData();
            MemoryStream ms = new MemoryStream();
            doc.Save(ms);
            ms.Position = 0;
            XMLBasedDocument back = NewDocument(ext);
            back.Load(ms, "adressen.xml");
            back.LoadData();
            return back;
        }

        [Fact]
        public void DocumentSavedToAStreamLoadsBackWithItsMembers()
        {
            AdressExtension ext = new AdressExtension();
            XMLBasedDocument doc = NewDocument(ext);
            doc.XmlDocument = new XmlDocument { InnerXml = "<Adressen/>" };
            // The ampersand and angle brackets check that the text survives XML escaping
            // unchanged.
            doc["Name"] = "Müller & Söhne <GmbH>";
            // Anschrift and Filialen are read without being set and are edited in place, so the
            // test relies on them being created automatically.
            Anschrift a = (Anschrift)doc["Anschrift"];
            a.Ort = "Köln";
            a.Plz = 50667;
            a.Zeilen.Add("Hinterhof");
            ((List<Anschrift>)doc["Filialen"]).Add(new Anschrift { Ort = "Bonn" });

            XMLBasedDocument back = SavedAndLoaded(doc, ext);

            Assert.Equal("Müller & Söhne <GmbH>", back["Name"]);
            Anschrift b = (Anschrift)back["Anschrift"];
            Assert.Equal("Köln", b.Ort);
            Assert.Equal(50667, b.Plz);
            Assert.Equal(new[] { "Hinterhof" }, b.Zeilen);
            Assert.Equal("Bonn", Assert.Single((List<Anschrift>)back["Filialen"]).Ort);
            // 21 is the length of the name: six letters, space, ampersand, space, five letters,
            // space, and the six characters of "<GmbH>".
            Assert.Equal(21, back["NameLaenge"]);
            Assert.Equal("adressen.xml", back.DocumentName);
            Assert.Equal("Köln", ext.Loaded.GetExtensionMemberPath("Anschrift/Ort"));
            // Each path segment walks one step into the object: Zeilen, then Item, then index 0. A
            // field Anschrift lacks, such as Strasse, yields null.
            Assert.Equal("Hinterhof", ext.Loaded.GetExtensionMemberPath("Anschrift/Zeilen/Item/0"));
            Assert.Null(ext.Loaded.GetExtensionMemberPath("Anschrift/Strasse"));
            Assert.Equal("Köln", ObjectExplorer.PathResolve(back["Anschrift"], new List<string> { "Ort" }));
            Assert.Equal(50667, new ObjectExplorer(b).Get<int>("Plz"));

            // A template with no extensions must load, read and write a document without throwing;
            // nothing else is asserted.
            XMLBasedDocument leer = new XMLBasedDocument(new DocTemplate());
            leer.Load(new MemoryStream(System.Text.Encoding.UTF8.GetBytes("<Leer/>")), "leer.xml");
            leer.LoadData();
            leer.SaveData();
        }

        [Fact]
        public void ComputedMemberIsReadonlyAndFollowsItsSource()
        {
            AdressExtension ext = new AdressExtension();
            XMLBasedDocument doc = NewDocument(ext);
            doc["Name"] = "ab";
            Assert.Equal(2, doc["NameLaenge"]);
            doc["Name"] = "abcd";
            Assert.Equal(4, doc["NameLaenge"]);
            // Writing to the computed member and writing to an undeclared name both throw
            // InvalidOperationException.
            Assert.Throws<System.InvalidOperationException>(() => doc["NameLaenge"] = 3);
            Assert.Throws<System.InvalidOperationException>(() => doc["Unbekannt"] = 3);
        }

        [Fact]
        public void ObsoleteMemberIsReadFromOldFilesAndNeverCreated()
        {
            MemberSpecification neu = new MemberSpecification("Anschrift", typeof(Anschrift));
            neu.AddBackwardCompatibleMember(new ObsoleteMemberSpecification("Ort", typeof(string)));
            DocTemplate t = new DocTemplate();
            t.RegisterExtension(new SingleExtension(neu));
            XMLBasedDocument doc = new XMLBasedDocument(t);
            doc.Load(new MemoryStream(System.Text.Encoding.UTF8.GetBytes("<Alt><Ort>Trier</Ort></Alt>")), "alt.xml");
            doc.LoadData();

            IDocumentMember m = doc.Member["Anschrift"];
            // The Ort read from the old root is reachable only through Anschrift's
            // BackwardCompatibleMember; no top-level Ort member is created.
            Assert.Equal("Trier", m.BackwardCompatibleMember["Ort"].DataObject);
            Assert.Null(doc["Ort"]);
        }

        class SingleExtension : Extension
        {
            public SingleExtension(MemberSpecification m)
            {
                AddSpecification(m);
            }
        }
    }
}
