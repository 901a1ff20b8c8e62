/*
 * Contracts for a document made of named members, each holding a data object described by a
 * specification. A specification gives the member's name, external name, data type and readonly
 * and auto-create flags. It can create a default object and lists older specifications for
 * backward compatibility. Members raise DataObjectChanged when their object changes, and document
 * information raises DocumentInfoChanged. Computed members receive their document before Compute
 * runs.
 */
using System;
using System.Collections.Generic;

namespace Evdavik.BaseData
{
//--------------------------------------------------------------------------------
//delegate definitions
    public delegate void DataObjectChangedHandler(IDocumentMember sender);
    public delegate void DocumentInfoChangedHandler(IDocumentInformation sender);

//--------------------------------------------------------------------------------

    public interface IDocument
    {
        object this[string name] { get; set; }
        Dictionary<string, IDocumentMember> Member { get; }
        IDocumentMember CreateMember(IDocumentMemberSpecification specification);

        string DocumentName { get; }
    }

//--------------------------------------------------------------------------------

    public interface IDocumentMember
    {
        string Name { get; }
        bool IsModified { get; }
        object DataObject { get; set; }
        event DataObjectChangedHandler DataObjectChanged;
        IDocumentMemberSpecification Specification { get; }
        /// <summary>
        /// Members found under older specifications that actually held data, keyed by member name;
        /// in XmlDocDataItem this stays null until such data is found.
        /// </summary>
        Dictionary<string, IDocumentMember> BackwardCompatibleMember { get; }
        IDocument Document { get; }
        void DocumentCreationFinished(IDocument doc);
    }

//--------------------------------------------------------------------------------

    public interface IDocumentMemberSpecification
    {
        string MemberName { get; }
        /// <summary>
        /// Name of the member's element in the saved XML as XmlDocDataItem uses it, which may
        /// differ from MemberName.
        /// </summary>
        string ExternalName { get; }
        string Version { get; }
        bool IsReadonly { get; }
        /// <summary>
        /// When set, XmlDocDataItem calls CreateObject whenever stored data yields no object.
        /// </summary>
        bool AutoCreate { get; }
        Type DataType { get; }
        object CreateObject(IDocument doc);
        void AfterLoadObject(IDocumentMember member);
        IDocumentMemberSpecification[] BackwardCompatibleSpecification { get; }
    }

//--------------------------------------------------------------------------------

    public interface IDocumentInformation
    {
        event DocumentInfoChangedHandler DocumentInfoChanged;
        [System.Xml.Serialization.XmlIgnore]
        System.IO.FileInfo FileInfo { get; }
        [System.Xml.Serialization.XmlIgnore]
        bool IsUnsaved { get; }
        [System.Xml.Serialization.XmlIgnore]
        bool IsReadonly { get; }
        [System.Xml.Serialization.XmlIgnore]
        IFileType FileType { get; }
    }

//--------------------------------------------------------------------------------

    public interface IComputedMember<T>
    {
    // related document is needed to access other members.
        void SetDocument(IDocument doc);

        T Compute();
    }
}
