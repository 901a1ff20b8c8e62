Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Die Start-Konfiguration: zu ladende Module und Werte für ExternalSwitch-Schalter.
''' </summary>
<XmlRoot("AppSetup")> _
Public Class AppSetup
    ''' <summary>
    ''' Each entry is written as a Module element inside the Modules element, and each switch as a
    ''' Switch element inside Switches.
    ''' </summary>
    <XmlArrayItem("Module")> Public Modules As SetupModule()
    <XmlArrayItem("Switch")> Public Switches As SetupSwitch()
End Class

Public Class SetupModule
    <XmlAttribute()> Public assemblyname As String
End Class

''' <summary>
''' Setzt das statische Feld oder die Eigenschaft, deren ExternalSwitch den Namen name trägt.
''' </summary>
Public Class SetupSwitch
    ''' <summary>
    ''' This is matched against the DisplayName of an ExternalSwitchAttribute, not against the field
    ''' or property's own name.
    ''' </summary>
    <XmlAttribute()> Public name As String
    ''' <summary>
    ''' The member type's TypeDescriptor converter turns this into a value with the invariant
    ''' culture, so numbers are read the same way under any UI culture.
    ''' </summary>
    <XmlAttribute()> Public value As String

    ''' <summary>
    ''' Only public static members of already loaded assemblies are searched. The first member whose
    ''' switch name matches is set and the method returns, so a duplicate name changes only the
    ''' first one found.
    ''' </summary>
    Public Sub Apply()
        Const flags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
        For Each a As Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim types As Type()
            Try
                types = a.GetTypes()
            Catch ex As ReflectionTypeLoadException
                ' An assembly whose types partly fail to load still gives the types that loaded.
                ' The failed slots are Nothing and are skipped below.
                types = ex.Types
            End Try
            For Each t As Type In types
                If t Is Nothing Then Continue For
                For Each m As MemberInfo In t.GetMembers(flags)
                    Dim sw As Evdavik.GlobalRes.ExternalSwitchAttribute = CType(Attribute.GetCustomAttribute(m, GetType(Evdavik.GlobalRes.ExternalSwitchAttribute)), Evdavik.GlobalRes.ExternalSwitchAttribute)
                    If sw Is Nothing OrElse sw.DisplayName <> name Then Continue For
                    If TypeOf m Is FieldInfo Then
                        Dim f As FieldInfo = CType(m, FieldInfo)
                        f.SetValue(Nothing, TypeDescriptor.GetConverter(f.FieldType).ConvertFromInvariantString(value))
                        Return
                    ElseIf TypeOf m Is PropertyInfo Then
                        Dim p As PropertyInfo = CType(m, PropertyInfo)
                        p.SetValue(Nothing, TypeDescriptor.GetConverter(p.PropertyType).ConvertFromInvariantString(value), Nothing)
                        Return
                    End If
                Next
            Next
        Next
        ' This is reached only when no loaded assembly has a matching field or property, so the
        ' assembly that declares the switch must be loaded before Apply runs.
        Throw New ArgumentException(String.Format("Schalter {0} nicht gefunden", name))
    End Sub
End Class
