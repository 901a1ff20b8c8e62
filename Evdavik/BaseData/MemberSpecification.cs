/*
 * MemberSpecification describes one document member: its internal and external names, data type,
 * version, flags and optional legacy specifications. It builds data objects through its Extension
 * or through a parameterless constructor. CreateMember normally lets the document pick the member
 * class. The subclasses override this: obsolete specs use XmlDocDataItem on XML documents, and
 * computed specs build read-only members that work out their value on each read. Those values come
 * either from a delegate or from an IComputedMember<T> instance made for each document.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace Evdavik.BaseData
{
	public class MemberSpecification: IDocumentMemberSpecification
	{
		private string m_member;
		private string m_external;
		private Extension m_Extension;
		private List<IDocumentMemberSpecification> m_BackwardCompatibleMember;
		private string m_version;
		private bool m_Readonly;
		private bool m_Computed;
		
		private bool m_AutoCreate;
		private Type m_ElementType;
		
		public Extension Extension
		{
			get { return m_Extension; }
			set { m_Extension = value; }
		}

		/// <summary>
		/// The external name defaults to the member name, AutoCreate starts true, and Version stays
		/// null until it is set.
		/// </summary>
		public  MemberSpecification(string name, Type ElementType)
		{
			m_member = name;
			m_external = name;
			m_ElementType = ElementType;
			m_AutoCreate = true;
			m_Readonly = false;
		}

		public  MemberSpecification(string name, Type ElementType, string externalname)
		{
			m_member = name;
			m_ElementType = ElementType;
			m_AutoCreate = true;
			m_external = externalname;
			m_Readonly = false;
		}

		public void AddBackwardCompatibleMember(MemberSpecification m)
		{
			if (m_BackwardCompatibleMember == null)
				m_BackwardCompatibleMember = new List<IDocumentMemberSpecification>();
			
			m_BackwardCompatibleMember.Add(m);
		}
		
		/// <summary>
		/// Gives null rather than an empty array when no legacy spec was added, and a fresh copy
		/// otherwise.
		/// </summary>
		public IDocumentMemberSpecification[] BackwardCompatibleSpecification {
			get { 
				if (m_BackwardCompatibleMember == null) return null;
				else return m_BackwardCompatibleMember.ToArray();
			}
		}
		
		public string MemberName {
			get { return m_member; }
			set { m_member = value; }
		}
		
		/// <summary>
		/// The interface sees these values read-only; the setters exist only on the class.
		/// </summary>
		string IDocumentMemberSpecification.MemberName {
			get { return m_member; }
		}
		
		public string ExternalName {
			get { return m_external; }
			set { m_external = value; }
		}
		
		string IDocumentMemberSpecification.ExternalName {
			get { return m_external; }
		}
		
		public string Version {
			get { return m_version; }
			set { m_version = value; }
		}
		
		string IDocumentMemberSpecification.Version {
			get { return m_version; }
		}
		/// <summary>
		/// sets the document member readonly. Be careful: none from the outside must sets data then.
		/// </summary>
		public bool Readonly {
			get { return m_Readonly; }
			set { m_Readonly = value; }
		}
		public bool Computed {
			get { return m_Computed; }
			set { m_Computed = value; }
		}
		bool IDocumentMemberSpecification.IsReadonly {
			get { return m_Readonly; }
		}
		
		/// <summary>
		/// if true, the data member is automatically created if missing in call of IDocument.DataObject. Where false, this call returns null.
		/// </summary>
		public bool AutoCreate {
			get { return m_AutoCreate; }
			set { m_AutoCreate = value; }
		}
		
		/// <summary>
		/// gets the expected data type
		/// </summary>
		public Type DataType {
			get { return m_ElementType; }
		}
		

		/// <summary>
		/// The extension gets the first chance to build the object. If there is no extension, or it
		/// returns null, the public parameterless constructor is used, and a type with only a
		/// constructor taking an int throws InvalidProgramException. InitializeObject runs on
		/// either result.
		/// </summary>
		public virtual object CreateObject(IDocument doc)
		{
			object o = null;
			if (m_Extension != null)
				o = m_Extension.CreateDataObject(doc, this);
			
			if (o == null) {
				ConstructorInfo ci = m_ElementType.GetConstructor(Type.EmptyTypes);
				if (ci == null) throw new System.InvalidProgramException(String.Format("ElementType {0} has no parameterless public constructor", m_ElementType.FullName));
				o = ci.Invoke(Type.EmptyTypes);
			}
			
			InitializeObject(o);
			return o;
		}
		
		/// <summary>
		/// SQLDocDataItem calls this with its object already cached, so member.DataObject here
		/// returns it without loading again.
		/// </summary>
		public virtual void AfterLoadObject(IDocumentMember member)
		{
			if (m_Extension!=null) m_Extension.AfterLoadObject(member);
			InitializeObject(member.DataObject);
		}
		
		/// <summary>
		/// An empty hook for subclasses that runs for both created and loaded objects.
		/// </summary>
		public virtual void InitializeObject(object data)
		{
		}
		
		public virtual IDocumentMember CreateMember(IDocument doc)
		{
			return doc.CreateMember(this);
		}
	}
	
	
	
	public class ObsoleteMemberSpecification: MemberSpecification
	{
		public ObsoleteMemberSpecification(string name, Type ElementType) : base(name, ElementType)
		{
			// Absent legacy data stays null instead of being created.
			AutoCreate = false;
		}
		
		public override IDocumentMember CreateMember(IDocument doc)
		{
#pragma warning disable 619
			if (doc is XMLBasedDocument) return new XMLBasedDocument.XmlDocDataItem(doc as XMLBasedDocument, this);
#pragma warning restore 619
			else return base.CreateMember(doc);
		}	
	}
	
	public class UnsafedMemberSpecification: MemberSpecification
	{
		public UnsafedMemberSpecification(string name, Type ElementType) : base(name, ElementType)
		{
		}
	}
	
	public class ComputedMemberSpecification<T> : MemberSpecification
	{
		public delegate T Computation(IDocument de);
		protected Computation m_computation;
		
		/// <summary>
		/// The value comes only from the delegate, so the member never auto-creates and is
		/// read-only.
		/// </summary>
		public ComputedMemberSpecification(string name, Computation computation) : base(name, typeof(T))
		{
			AutoCreate = false;
			Readonly = true;
			Computed = true;
			m_computation = computation;
		}

		public Computation computation { get { return m_computation; } }

		public override IDocumentMember CreateMember(IDocument doc)
		{
			return new ComputedMember<T>(this,doc);
		}
	}
	
	public class ComputedMember<T> : IDocumentMember 
	{		
		protected ComputedMemberSpecification<T> m_specification;

		protected IDocument m_doc;
		public IDocument Document {
			get { return m_doc; }
		}
		
		public event DataObjectChangedHandler DataObjectChanged;

		public ComputedMember(ComputedMemberSpecification<T> specification, IDocument doc) 
		{
			m_doc = doc;
			m_specification = specification;
		}

		public string Name
		{
			get { return m_specification.MemberName; }
		}

		public bool IsModified
		{
			get { return false; }
		}

		public object DataObject
		{
			// Runs the delegate on every read with no caching, and never raises DataObjectChanged.
			get { return m_specification.computation(m_doc); }
			set { throw new InvalidOperationException(string.Format("the document member {0} is computed and readonly", Name)); }
		}
		
		public IDocumentMemberSpecification Specification {
			get { return m_specification; }
		}

		public Dictionary<string, IDocumentMember> BackwardCompatibleMember {
			get { return null; }
		}
		void IDocumentMember.DocumentCreationFinished(IDocument doc) {}

	}
	
		
	public class CachedComputedMemberSpecification<T> : MemberSpecification
	{
		public delegate T Computation();
		
		protected System.Reflection.ConstructorInfo m_computationClass;
		
		public CachedComputedMemberSpecification(string name, Type computationClass) : base(name, typeof(T))
		{
			AutoCreate = false;
			Readonly = true;
			Computed = true;
			// The class is checked here, when the spec is defined. It must implement
			// IComputedMember<T> and have a public parameterless constructor, or this throws
			// InvalidOperationException.
			if (!typeof(IComputedMember<T>).IsAssignableFrom(computationClass))
				throw new InvalidOperationException(string.Format("Class {0} does not implement IComputedMember<{1}>",computationClass.FullName, typeof(T).FullName));

			m_computationClass = computationClass.GetConstructor(Type.EmptyTypes);
			if (m_computationClass==null) throw new InvalidOperationException(string.Format("Class {0} has no parameterless public constructor",computationClass.FullName));
		}

		public override IDocumentMember CreateMember(IDocument doc)
		{
			// Each member gets its own computer instance, and the as-cast cannot give null because
			// the constructor checked the interface.
			return new CachedComputedMember<T>(this,doc,m_computationClass.Invoke(new object[0]) as IComputedMember<T>);
		}
	}
	
	public class CachedComputedMember<T> : IDocumentMember 
	{		
		protected CachedComputedMemberSpecification<T> m_specification;
		protected IComputedMember<T> m_computer;
		protected IDocument m_doc;
		
		public IDocument Document {
			get { return m_doc; }
		}
		
		public event DataObjectChangedHandler DataObjectChanged;

		public CachedComputedMember(CachedComputedMemberSpecification<T> specification, IDocument doc, IComputedMember<T> computer) 
		{
			m_doc = doc;
			m_specification = specification;
			m_computer = computer;
		}

		public string Name
		{
			get { return m_specification.MemberName; }
		}

		public bool IsModified
		{
			get { return false; }
		}

		public object DataObject
		{
			// Each read asks the computer, so any caching is up to the IComputedMember<T>
			// implementation.
			get { return m_computer.Compute(); }
			set { throw new InvalidOperationException(string.Format("the document member {0} is computed and readonly", Name)); }
		}
		
		public IDocumentMemberSpecification Specification {
			get { return m_specification; }
		}

		public Dictionary<string, IDocumentMember> BackwardCompatibleMember {
			get { return null; }
		}
		
		void IDocumentMember.DocumentCreationFinished(IDocument doc)
		{
			// BaseDocument calls this only after all members are in place, and this is when the
			// computer receives its document.
			m_computer.SetDocument(doc);
		}
	}
	
}
