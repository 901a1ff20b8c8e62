using System;
using System.Xml.Serialization;
using System.Reflection;
using System.Collections.Generic;

namespace Evdavik.BaseData
{
	public class ExtensionMember
	{
		public ExtensionMember()
		{
			// Construction time is stored as text in the current culture format.
			time = System.DateTime.Now.ToString();
		}
		
		public ExtensionMember(string xmlname, System.Reflection.Assembly dll, string member, string xmlversion)
		{
			this.member = member;
			this.library = dll.GetName().Name;
			this.libversion = dll.GetName().Version.ToString();
			this.xmlname = xmlname;
			this.xmlversion = xmlversion;
			this.time = System.DateTime.Now.ToString();
		}

		[XmlAttribute]
		public string member { get; set; }
		[XmlAttribute]
		public string xmlname { get; set; }
		[XmlAttribute]
		public string xmlversion { get; set; }
		[XmlAttribute]
		public string library { get; set; }
		[XmlAttribute]
		public string libversion { get; set; }
		[XmlAttribute]
		public string time { get; set; }
	}

	public class BaseDocumentInfo
	{
		protected string readingappname;
		protected string readingappversion;
		protected string readingconfigversion;
		protected DateTime readingdate;
		protected ExtensionMember[] readingmemberlist;

		public ExtensionMember[] ReadMembers { get { return readingmemberlist; } }

		/// <summary>
		/// The name of the Application. this property returns required information to save the document. You should overwrite it in a MemberSavingEvent.
		/// </summary>
		public virtual string appname {
			// The getter always reports the running application for saving; the setter only
			// records the value read from a document.
			get { return System.Windows.Forms.Application.ProductName; }
			set { readingappname = value; }
		}
		/// <summary>
		/// The version of the Application this time. this property returns required information to save the document. You should overwrite it in a MemberSavingEvent.
		/// </summary>
		public virtual string appversion {
			get { return System.Windows.Forms.Application.ProductVersion; }
			set { readingappversion = value; }
		}
		/// <summary>
		/// The version of the configuration this time.this property returns required information to save the document. You should overwrite it in a MemberSavingEvent.
		/// </summary>
		public virtual string configversion {
			get { return null; }
			set { readingconfigversion = value; }
		}
		/// <summary>
		/// The date of the document this time. This property returns required information to save the document.
		/// </summary>
		public DateTime docdata {
			// Saving always writes the current time; the value read back is kept separately in
			// WrittenAt.
			get { return DateTime.Now; }
			set { readingdate = value; }
		}

		/// <summary>
		/// returns the name of the application when this document was written
		/// </summary>
		public string WrittenByAppname
		{
			get { return readingappname; }
		}

		/// <summary>
		/// returns the version of the application when this document was written
		/// </summary>
		public string WrittenByAppVersion
		{
			get { return readingappversion; }
		}
		/// <summary>
		/// returns the version of the driver configuration when this document was written
		/// </summary>
		public string WrittenByConfigVersion
		{
			get { return readingconfigversion; }
		}

		/// <summary>
		/// returns the date when this document was written
		/// </summary>
		public DateTime WrittenAt
		{
			get { return readingdate; }
		}

		[XmlArray, XmlArrayItem("exmember", typeof(ExtensionMember))]
		public ExtensionMember[] members {
			
			get {
				
				DocTemplate templ = Documents.Template;
				if (templ==null) return null;
				// Iterated once per entry read from the document, so each spec match is rechecked
				// per entry.
				System.Collections.Generic.IEnumerable<MemberSpecification> specs = templ.Specifications;
				List<ExtensionMember> r = new List<ExtensionMember>();
				
				//copy readingmemberlist for unknown extensions
				if (readingmemberlist!=null)
				{
					bool known;
					foreach (ExtensionMember em in readingmemberlist)
					{
						// Read entries whose xmlname matches a current spec (ignoring case) are
						// dropped, because the spec is rewritten below with current library data.
						known = false;
						foreach (MemberSpecification spec in specs)
							if (string.Compare(spec.ExternalName,em.xmlname,true)==0)
						{
							known = true;
							break;
						}
						
						if (!known) r.Add(em);
					}
				}
				
				foreach (MemberSpecification spec in specs)
				{

					// Every current spec is written with the entry assembly's name and version,
					// not the extension's own assembly.
					r.Add(new ExtensionMember(spec.ExternalName, Assembly.GetEntryAssembly(), spec.MemberName, spec.Version));
				}
					
				return r.ToArray();
			}

			set {
				readingmemberlist = value;
			}
		}

		[XmlElement("member")]
		public Member[] oldmember {	// example entry to hold compatibility to BaseComplexDoc
			// Always null on write, so the old element is only read, never saved again.
			get { return null;}
			set {
				if (value!=null)
				{
					readingmemberlist = new ExtensionMember[value.Length];
					for (int i=0; i<value.Length;i++)
					{
						// Converts the old entries into the new list, replacing anything set
						// before; the int version becomes its text form.
						readingmemberlist[i] = new ExtensionMember(value[i].xmlname, Assembly.GetEntryAssembly(),value[i].name, value[i].version.ToString());
					}
				}
			}
		}
		
		public class Member
		{
			[XmlAttribute]
			public string xmlname { get; set; }
			[XmlAttribute]
			public string name { get; set; }
			[XmlAttribute]
			public int version { get; set; }
		}
	}
}
