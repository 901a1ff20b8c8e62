/*
 * Connects extensions to documents. An Extension owns a list of member specifications and
 * lifecycle events, and a DocTemplate registers extensions and forwards OnLoad, CheckInitialConfig
 * and CheckFinalConfig to each in registration order. For a given document,
 * Extension.CreateDocMember builds one member per specification and wraps them in a
 * SingleDocExtension for one member or a MultipleDocExtension for several, giving keyed access to
 * their data objects. Slash-separated paths are resolved by taking the first segment as a member
 * and walking into its data object with Extension.PathResolve, which reads fields, properties,
 * indexers and methods by reflection and converts string arguments with type converters.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;

namespace Evdavik.BaseData
{
    /// <summary>
    /// A Document aggregates a set of DocExtensions.
    /// </summary>
    public abstract class DocExtension : IDocumentMemberProvider
    {
        /// <summary>
        /// Document the members belong to and the extension that created them; AfterLoad and path
        /// resolution call back into that extension.
        /// </summary>
        protected IDocument m_document;
        protected Extension m_extension;

        /// <summary>
        /// retrieve members for fast UI access
        /// </summary>
        /// <returns></returns>
        public abstract IDocumentMember[] GetMember();

        /// <summary>
        /// retrieve data object by key
        /// </summary>
        /// <param name="key"></param>
        /// <param name="DDI"></param>
        /// <returns></returns>
        protected abstract bool GetDDI(string key, out IDocumentMember DDI);

        public DocExtension(IDocument doc, Extension ext)
        {
            m_extension = ext;
            m_document = doc;
        }

        /// <summary>
        /// Returns null for an unknown key.
        /// </summary>
        public IDocumentMember GetMember(string key)
        {
            IDocumentMember res;
            if (GetDDI(key, out res))
                return res;
            return null;
        }

        public IDocument document { get { return m_document; } }

        /// <summary>
        /// Hands this member set to the owning extension's AfterLoadData hook;
        /// XMLBasedDocument.LoadData calls it for each extension after every member is bound to its
        /// XML.
        /// </summary>
        public virtual void AfterLoad()
        {
            m_extension.AfterLoadData(this);
        }

        /// <summary>
        /// access data object by key in a dictionary like fashion
        /// </summary>
        /// <param name="key"></param>
        public object this[string key]
        {
            // Assignment goes through the member's DataObject setter, so its own change handling
            // runs; an unknown key throws InvalidOperationException rather than adding anything.
            set
            {
                IDocumentMember res;
                if (GetDDI(key, out res))
                    res.DataObject = value;
                else
                    throw new InvalidOperationException(String.Format("Member {0} nicht implementiert", key));
            }
            // Returns null both for an unknown key and for a member whose data object is null.
            get
            {
                IDocumentMember m;
                if (GetDDI(key, out m))
                    return m.DataObject;
                return null;
            }
        }

        /// <summary>
        /// Example: for "Opts/Items/2", the data object of member "Opts" is read and ["Items","2"]
        /// goes to PathResolve, which takes both segments at once for a one-parameter indexer or
        /// method. The loop relies on each PathResolve call removing the segments it used.
        /// </summary>
        public object GetExtensionMemberPath(string name)
        {
            string[] path = name.Split('/');
            var res = this[path[0]];
            if (res == null)
                return null;                         // member does not exist
            if (path.Length == 1)                    // single member
                return res;
            // for complex structures we need to document the extensioname/path as for internal extension members
            List<string> actargs = new List<string>(path.Length);
            for (int i = 1; i < path.Length; i++)
                actargs.Add(path[i]);
            // A null intermediate value ends the walk early.
            while (res != null && actargs.Count > 0)
                res = m_extension.PathResolve(res, actargs);
            // Leftover segments mean a step could not be resolved, so the whole path yields null.
            if (actargs.Count != 0)
                return null;
            return res;
        }
    }

    /// <summary>
    /// Member set of exactly one member, matched by name ignoring case.
    /// </summary>
    public class SingleDocExtension : DocExtension
    {
        protected IDocumentMember m_data;

        internal SingleDocExtension(IDocument doc, Extension ext, IDocumentMember data)
            : base(doc, ext)
        {
            m_data = data;
        }

        public override IDocumentMember[] GetMember()
        {
            return new IDocumentMember[] { m_data };
        }

        protected override bool GetDDI(string key, out IDocumentMember DDI)
        {
            if (string.Compare(key, m_data.Name, true) == 0)
            {
                DDI = m_data;
                return true;
            }
            DDI = null;
            return false;
        }
    }

    /// <summary>
    /// Member set keyed by name in a Dictionary with the default comparer, so lookups are
    /// case-sensitive, unlike SingleDocExtension.
    /// </summary>
    public class MultipleDocExtension : DocExtension
    {
        protected Dictionary<string, IDocumentMember> m_data;

        internal MultipleDocExtension(IDocument doc, Extension ext, IDocumentMember[] data)
            : base(doc, ext)
        {
            // Dictionary.Add throws ArgumentException when two members share a name.
            m_data = new Dictionary<string, IDocumentMember>(data.Length);
            for (int i = 0; i < data.Length; i++)
                m_data.Add(data[i].Name, data[i]);
        }

        /// <summary>
        /// Returns a new array on each call, in dictionary enumeration order.
        /// </summary>
        public override IDocumentMember[] GetMember()
        {
            var lres = new IDocumentMember[m_data.Count];
            int i = 0;
            foreach (var m in m_data.Values)
                lres[i++] = m;
            return lres;
        }

        protected override bool GetDDI(string key, out IDocumentMember DDI)
        {
            return m_data.TryGetValue(key, out DDI);
        }
    }
//--------------------------------------------------------------------------------

    public class DocTemplate
    {
        /// <summary>
        /// Registered extensions; every loop below follows registration order.
        /// </summary>
        protected List<Extension> m_extensions;

        public DocTemplate()
        {
            m_extensions = new List<Extension>();
        }

        /// <summary>
        /// The duplicate check is a Debug.Assert and runs only in debug builds; the back-reference
        /// lets the extension reach its template.
        /// </summary>
        public void RegisterExtension(Extension ext)
        {
            Debug.Assert(!m_extensions.Contains(ext));
            ext.DocTemplate = this;
            m_extensions.Add(ext);
        }

        /// <summary>
        /// Same as the one-argument overload, also setting predefined.
        /// </summary>
        public void RegisterExtension(Extension ext, bool predefined)
        {
            Debug.Assert(!m_extensions.Contains(ext));
            ext.predefined = predefined;
            ext.DocTemplate = this;
            m_extensions.Add(ext);
        }

        /// <summary>
        /// Clears the back-reference; List.Remove drops the first matching entry.
        /// </summary>
        public void UnregisterExtension(Extension ext)
        {
            Debug.Assert(m_extensions.Contains(ext));
            ext.DocTemplate = null;
            m_extensions.Remove(ext);
        }

        public void LoadExtensions()
        {
            foreach (var e in m_extensions)
                e.OnLoad();
        }

        public void CheckInitialConfig()
        {
            foreach (var e in m_extensions)
            {
                e.CheckInitialConfig();
            }
        }

        public void CheckFinalConfig()
        {
            foreach (var e in m_extensions)
            {
                e.CheckFinalConfig();
            }
        }

        /// <summary>
        /// Returns a copy, so callers cannot change the registration list.
        /// </summary>
        public Extension[] Extensions
        {
            get
            {
                return m_extensions.ToArray();
            }
        }

        /// <summary>
        /// True if any registered extension has a specification with this member name, compared
        /// ignoring case.
        /// </summary>
        public bool HasMember(string key)
        {
            foreach (var m in m_extensions)
                if (m.HasMember(key))
                    return true;
            return false;
        }

        /// <summary>
        /// Builds a new list on each call, concatenating every extension's specifications in
        /// registration order.
        /// </summary>
        public IEnumerable<MemberSpecification> Specifications
        {
            get
            {
                List<MemberSpecification> lres = new List<MemberSpecification>();
                foreach (var m in m_extensions)
                   lres.AddRange(m.Specifications);
                return lres;

            }
        }

    }

//--------------------------------------------------------------------------------

    public abstract class Extension
    {
        /// <summary>
        /// Specifications added through AddSpecification; CreateDocMember builds one member from
        /// each.
        /// </summary>
        private List<MemberSpecification> m_specifications;

        public DocTemplate DocTemplate
        {
            get;
            set;
        }

        public delegate void NotifyHandler(Extension sender);

        public event NotifyHandler Install;
        public event NotifyHandler Uninstall;
        public event NotifyHandler Load;
        public event NotifyHandler Unload;
        protected string m_DisplayName;		// what is displayed in status/hint

        public int ImageOffset             // index offset for usage in images for nodes
        { get { return m_ImageOffset; } set { m_ImageOffset = value; } }

        public bool predefined;                 // true for predefined extensions not to be deleted.
        protected int m_ImageOffset;               // offset for regstring muliple visivility extension e.g. protection

        public string DisplayName { get { return m_DisplayName; } }

        public Extension()
        {
            m_specifications = new List<MemberSpecification>();
            predefined = false;
        }

        public virtual System.Windows.Forms.Control[] OptionsPages(IFormOptions form, IDocument doc)
        {
            return null;
        }
        public virtual System.Windows.Forms.TreeNode[] GetRootNodes(IDocument doc, DocumentContext context)
        {
            return null;
        }

        /// <summary>
        /// called after load of all extensions, used for recurring tasks
        /// </summary>
        /// <param name="de"></param>
        public virtual void AfterLoadData(DocExtension de)
        {
        }

        /// <summary>
        /// called after a single data item's data object was loaded
        /// </summary>
        /// <param name="dm"></param>
        public virtual void AfterLoadObject(IDocumentMember dm)
        {
        }

        /// <summary>
        /// creates a data object if missing on demand
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="m"></param>
        /// <returns></returns>
        public virtual object CreateDataObject(IDocument doc, IDocumentMemberSpecification m)
        {
            return null;
        }

        public virtual Dictionary<string, object> Attribute
        {
            get { return null; }
            set { }
        }

        public virtual System.Windows.Forms.Control GetAboutControl()
        {
            return null;
        }

        public virtual System.Drawing.Image GetImages()
        {
            return null;
        }
        public virtual System.Drawing.Image GetImageStrip()
        {
            return null;
        }

        /// <summary>
        /// Raises Load for its subscribers; DocTemplate.LoadExtensions calls this for each
        /// extension.
        /// </summary>
        public virtual void OnLoad()
        {
            if (Load != null)
                Load(this);
        }

        public virtual void OnUnLoad()
        {
            if (Unload != null)
                Unload(this);
        }

        public virtual void OnInstall()
        {
            if (Install != null)
                Install(this);
        }

        public virtual void OnUninstall()
        {
            if (Uninstall != null)
                Uninstall(this);
        }

        /// <summary>
        /// Called after a Document was created and filled with default values before the document is initially shown
        /// </summary>
        public virtual void CheckInitialConfig()
        { }

        /// <summary>
        ///  Called after all changed where applied from OptionsPanel 
        ///  and after document load / profile panel switch
        /// </summary>
        public virtual void CheckFinalConfig()
        { }

        /// <summary>
        /// convert a string into a value specified by parametertype (use ChangeType)
        /// </summary>
        /// <param name="parameter"></param>
        /// <param name="parametertype"></param>
        /// <returns></returns>
        static public object MemberParameterConvert(string parameter, Type parametertype)
        {
            object p = parameter;
            if (!parametertype.IsAssignableFrom(p.GetType()))
            {
                var tc = System.ComponentModel.TypeDescriptor.GetConverter(parametertype);
                p = tc.ConvertFromInvariantString(parameter);
            }
            return p;
        }

        /// <summary>
        /// Only properties with exactly one index parameter are read, others yield null; a list
        /// indexer given "2" reads element 2.
        /// </summary>
        static public object ItemParameterResolve(object r, System.Reflection.PropertyInfo p, string parameter)
        {
            if (p.GetIndexParameters().Length == 1)
                return p.GetValue(r, new object[] { MemberParameterConvert(parameter, p.GetIndexParameters()[0].ParameterType) });
            return null;
        }

        /// <summary>
        /// Invokes a method only if it takes exactly one parameter, passing the converted argument;
        /// others yield null.
        /// </summary>
        static public object ItemParameterResolve(object r, MethodInfo m, string parameter)
        {
            if (m.GetParameters().Length == 1)
                return m.Invoke(r, new object[] { MemberParameterConvert(parameter, m.GetParameters()[0].ParameterType) });
            return null;
        }

        /// <summary>
        /// Looks up a public instance property by name ignoring case, then a method, and returns
        /// null when neither exists.
        /// </summary>
        static public object ItemParameterResolve(object r, string member, string parameter)
        {
            var pi = r.GetType().GetProperty(member, BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Public);
            if (pi != null)
                return ItemParameterResolve(r, pi, parameter);
            var mi = r.GetType().GetMethod(member, BindingFlags.IgnoreCase | BindingFlags.Instance | BindingFlags.Public);
            if (mi != null)
                return ItemParameterResolve(r, mi, parameter);
            return null;
        }

        /// <summary>
        /// overridable utility for accesing complex structures
        /// </summary>
        /// <param name="r"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public virtual object PathResolve(object r, List<string> args)
        {
            var mri = r.GetType().GetMember(args[0]);
            if (mri.Length != 0)
            {
                object parm;
                MemberInfo m = mri[0];
                switch (m.MemberType)
                {
                    case MemberTypes.Field:
                        args.RemoveAt(0);
                        return (m as FieldInfo).GetValue(r);
                    case MemberTypes.Property:
                        if ((m as PropertyInfo).GetIndexParameters().Length == 0)
                        {
                            args.RemoveAt(0);
                            return (m as PropertyInfo).GetValue(r, null);
                        }
                        else
                            if (args.Count > 1 && (m as PropertyInfo).GetIndexParameters().Length == 1)
                            {
                                parm = ItemParameterResolve(r, m as PropertyInfo, args[1]);
                                args.RemoveRange(0, 2);
                                return parm;
                            }
                        break;
                    case MemberTypes.Method:
                        if ((m as MethodInfo).GetParameters().Length == 0)
                        {
                            args.RemoveAt(0);
                            return (m as MethodInfo).Invoke(r, null);
                        }
                        else
                            if (args.Count > 1 && (m as MethodInfo).GetParameters().Length == 1)
                            {
                                parm = ItemParameterResolve(r, m as MethodInfo, args[1]);
                                args.RemoveRange(0, 2);
                                return parm;
                            }                        
                        break;
                }
            }
            return null;
        }

        /// <summary>
        /// Sets the specification's back-reference to this extension before storing it.
        /// </summary>
        protected void AddSpecification(MemberSpecification m)
        {
            m.Extension = this;
            m_specifications.Add(m);
        }

        /// <summary>
        /// Matches the name exactly and case-sensitively, unlike HasMember; removes only the first
        /// match and ignores unknown names.
        /// </summary>
        public void RemoveSpecification(string name)
        {
            for (int i = 0; i < m_specifications.Count; i++)
                if (m_specifications[i].MemberName == name)
                {
                    m_specifications[i].Extension = null;
                    m_specifications.RemoveAt(i);
                    return;
                }
        }

        /// <summary>
        /// Creates members in specification order. No specification throws
        /// InvalidOperationException, one gives a SingleDocExtension, and more give a
        /// MultipleDocExtension, whose constructor throws if two members share a name.
        /// </summary>
        public virtual DocExtension CreateDocMember(IDocument doc)
        {
            if (m_specifications.Count == 0)
                throw new InvalidOperationException(string.Format("Extension {0} has no member specifications", m_DisplayName));
            if (m_specifications.Count == 1)
                return new SingleDocExtension(doc, this, m_specifications[0].CreateMember(doc));

            var el = new IDocumentMember[m_specifications.Count];
            for (int i = 0; i < m_specifications.Count; i++)
                el[i] = m_specifications[i].CreateMember(doc);
            return new MultipleDocExtension(doc, this, el);
        }

        public virtual void OnCurrentDocumentChange(IDocument doc)
        {
        }

        /// <summary>
        /// Matching ignores case.
        /// </summary>
        public bool HasMember(string key)
        {
            foreach (var m in m_specifications)
                if (string.Compare(key, m.MemberName, true) == 0)
                    return true;
            return false;
        }

        /// <summary>
        /// Exposes the internal list itself, not a copy.
        /// </summary>
        public IEnumerable<MemberSpecification> Specifications
        {
            get { return m_specifications; }
        }
    }
}
