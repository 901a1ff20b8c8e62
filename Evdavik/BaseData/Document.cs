/*
 * Documents hands out one process-wide DocumentCollection and one DocTemplate, each built on first
 * access. A BaseDocument builds its member table from the template's extensions and then tells
 * every member that creation has finished. Reads and writes by member name go to that member's
 * DataObject. SQLBasedDocument holds an SqlConnection, and its members are SQLDocDataItem objects
 * that keep a value either as an object or as XML and convert between the two only when asked.
 */
using System;

using System.Xml;
using System.Xml.XPath;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Reflection;

namespace Evdavik.BaseData
{
	public static class Documents
	{
		private static DocumentCollection m_LoadedDocuments;
		
		private static DocTemplate m_Template;
		
		public static DocumentCollection LoadedDocuments
		{
			get {
				if (m_LoadedDocuments==null) m_LoadedDocuments = new DocumentCollection();
				return m_LoadedDocuments;
			}
		}

		public static DocTemplate Template
		{
			get {
				if (m_Template==null) m_Template = new DocTemplate();
				return m_Template;
			}
		}
	}

	public class DocumentCollection
	{
		private Dictionary<string,IDocument> m_documents;
		
		public DocumentCollection()
		{
			m_documents = new Dictionary<string, IDocument>(StringComparer.InvariantCultureIgnoreCase);
		}
		
		public object GetMember(string document, string member)
		{
			// Finds the document case-insensitively and then uses that document's own indexer; an
			// unknown document name throws KeyNotFoundException.
			return m_documents[document][member];
		}
	}
	
	public abstract class BaseDocument : IDocument
	{
		protected string m_name;
		protected Dictionary<string,IDocumentMember> m_member;
		protected List<DocExtension> m_extensions;
		protected DocTemplate m_template;

		public BaseDocument(DocTemplate templ)
		{
			m_template = templ;
			
			m_member = new Dictionary<string, IDocumentMember>(StringComparer.InvariantCultureIgnoreCase);
			m_extensions = new List<DocExtension>();
			DocExtension doce;
			// An extension whose CreateDocMember returns null adds nothing. Names must be unique
			// across all extensions, and since the table ignores case, adding Bitmap after bitmap
			// throws ArgumentException.
			foreach (Extension ext in templ.Extensions)
			{
				doce = ext.CreateDocMember(this);
				if (doce!=null) {
					foreach (IDocumentMember member in doce.GetMember())
					{
						if (m_member.ContainsKey(member.Name)) throw new ArgumentException(String.Format("Document Member {0} is supposed to be inserted twice", member.Name));
						m_member.Add(member.Name, member);
					}
					m_extensions.Add(doce);
				}
			}

			// required for synchonisation
			foreach (IDocumentMember member in m_member.Values) member.DocumentCreationFinished(this);
		}

		/// <summary>
		/// Provides easy access to contained values, if they are valid XmlDocDataItems.
		/// Do NOT CHANGE THE SETTER return value, as it will change the default behaviour!
		/// </summary>
		public object this[string member]
		{
			get {
				IDocumentMember m;
				// An unknown member reads as null but throws InvalidOperationException on write,
				// so a read cannot tell a missing member from an empty one.
				if (m_member.TryGetValue(member, out m)) return m.DataObject;
				else return null;
			}
			set {
				IDocumentMember m;
				if (m_member.TryGetValue(member, out m)) m.DataObject = value;
				else throw new InvalidOperationException(string.Format("Member {0} not implemented",member));
			}
		}

		/// <summary>
		/// returns the members of this document, keyed by member name.
		/// </summary>
		[XmlIgnore]
		public Dictionary<string, IDocumentMember> Member
		{
			get { return m_member; }
		}

		/// <summary>
		/// Specifications call IDocument.CreateMember, which lands here and passes on to
		/// DoCreateMember, so each document subclass chooses the member class.
		/// </summary>
		IDocumentMember IDocument.CreateMember(IDocumentMemberSpecification specification)
		{
			return DoCreateMember(specification);
		}
		
		protected abstract IDocumentMember DoCreateMember(IDocumentMemberSpecification specification);

		[XmlIgnore]
		public string DocumentName { get { return m_name; } }
	}
	
	
	internal class SQLBasedDocument : BaseDocument
	{
		protected System.Data.SqlClient.SqlConnection m_conn;
		
		public SQLBasedDocument(DocTemplate templ) : base(templ)
		{
		}
		
		public string ConnectionString
		{
			get {
				if (m_conn==null) return null;
				else return m_conn.ConnectionString;
			}
			// The connection can be set only once; a second assignment throws
			// InvalidProgramException, even with the same string.
			set {
				if (m_conn!=null) throw new System.InvalidProgramException("Reassign of SqlConnection to SqlBasedDocument not supported");
				m_conn= new System.Data.SqlClient.SqlConnection(value);
			}
		}

		public void Load()
		{
			// ConnectionString must be set before Load or Save.
			if (m_conn == null) throw new System.InvalidOperationException("No SqlConnection attached");
			
			foreach (IDocumentMember item in m_member.Values)
			{
			}
		}
		
		public void Save()
		{
			if (m_conn == null) throw new System.InvalidOperationException("No SqlConnection attached");
			
			foreach (IDocumentMember item in m_member.Values)
			{
			}
		}
		
		/// <summary>
		/// Keeps a value as a data object or as its XML text. Setting either form clears the other,
		/// and reading the missing form rebuilds it and keeps it.
		/// </summary>
		protected class SQLDocDataItem : IDocumentMember 
		{
			private SQLBasedDocument m_document;
			private object m_dataobject;
			private string m_xmlrepresentation;
			private Dictionary<string, IDocumentMember> m_BackwardCompatibleMember;
			private IDocumentMemberSpecification m_specification;

			public SQLDocDataItem(SQLBasedDocument document, IDocumentMemberSpecification specification)
			{
				m_document = document;
				m_specification = specification;
			}

			public event DataObjectChangedHandler DataObjectChanged;
			
			public IDocument Document {
				get { return m_document; }
			}

			public IDocumentMemberSpecification Specification {
				get { return m_specification; }
			}
			
			public string Name {
				get { return m_specification.MemberName; }
			}

			public Type DataType {
				get { return m_specification.DataType; }
			}
			
			public Dictionary<string, IDocumentMember> BackwardCompatibleMember {
				get { return m_BackwardCompatibleMember; }
			}
			void IDocumentMember.DocumentCreationFinished(IDocument doc) {}

			
			protected string Xml {
			
				get	{
					
					// Serialises the object on first request and caches the text, wrapped in an
					// element named xml_member_name.
					if (!String.IsNullOrEmpty(m_xmlrepresentation)) return m_xmlrepresentation;
					else if (m_dataobject==null) return null;
					else {
						m_xmlrepresentation = XmlConverter.ObjectToXMLElement(m_dataobject,"xml_member_name",true).OuterXml;
						return m_xmlrepresentation;
					}
				}

				set
				{
					m_xmlrepresentation = value;
					m_dataobject = null;
					
					if (DataObjectChanged!=null)
						DataObjectChanged(this);
				}
			}
			
			// this is based on Xml
			public object DataObject
			{
				get
				{
					// Deserialises only when no object is cached, so the hooks below run once for
					// each new XML text. When neither form is present, the result is null and
					// AutoCreate is not consulted.
					if (m_dataobject!=null) return m_dataobject;
					else if (!String.IsNullOrEmpty(m_xmlrepresentation)) {
						m_dataobject = XmlConverter.XMLToObject(m_xmlrepresentation, DataType);
						if (m_dataobject==null && m_specification.AutoCreate) m_dataobject = m_specification.CreateObject(Document);
						// m_dataobject is assigned before AfterLoadObject runs, so a hook that
						// reads member.DataObject gets this cached object and does not deserialise
						// again.
						if (m_dataobject!=null) m_specification.AfterLoadObject(this);
						return m_dataobject;
					} else return null;
				}

				set
				{
					m_dataobject = value;
					m_xmlrepresentation = null;
					if (DataObjectChanged!=null)
						DataObjectChanged(this);
				}
			}
			
			public bool IsModified
			{
				get { return false; }
			}

			/// <summary>
			/// Replaces the XML, drops the object and raises DataObjectChanged, then loads each
			/// legacy specification into its own item.
			/// </summary>
			public void Load(SQLBasedDocument doc)
			{
				m_xmlrepresentation = "irgendwas";
				m_dataobject =null;
				if (DataObjectChanged!=null)
					DataObjectChanged(this);

				if (m_specification.BackwardCompatibleSpecification!=null)
					foreach (IDocumentMemberSpecification memspec in m_specification.BackwardCompatibleSpecification)
				{
					SQLDocDataItem mi = new SQLDocDataItem(doc,memspec);
					// A legacy spec that auto-created would always give a non-null DataObject, so
					// its item would be kept even when nothing was loaded.
					System.Diagnostics.Debug.Assert(!memspec.AutoCreate);
					mi.Load(doc);
					if (mi.DataObject!=null)
					{
						// Only legacy items that produce an object are kept, keyed by name; the
						// dictionary stays null until the first one.
						if (m_BackwardCompatibleMember==null)
							m_BackwardCompatibleMember = new Dictionary<string, IDocumentMember>();
						m_BackwardCompatibleMember.Add(mi.Name,mi);
					}
				}
			}
			
			public void Save()
			{
				
			}
		}

		/// <summary>
		/// Specifications that override CreateMember, such as the computed ones, never reach this.
		/// </summary>
		protected override IDocumentMember DoCreateMember(IDocumentMemberSpecification specification)
		{
			return new SQLDocDataItem(this, specification);
		}

	}
}
