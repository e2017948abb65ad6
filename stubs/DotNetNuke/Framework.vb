' Plain stand-in for the DotNetNuke portal (the host program, served by no registry): provider
' configuration read from the <dotnetnuke> section group of web.config, and object creation.
Namespace DotNetNuke.Framework

    Public Class Reflection
        ' Creates ObjectNamespace.<default provider of ObjectProviderType> from a loaded assembly.
        Public Shared Function CreateObject(ByVal ObjectProviderType As String, ByVal ObjectNamespace As String, ByVal ObjectAssemblyName As String) As Object
            ' The type is looked up on every call in this stub; DNN caches the resolved type.
            Dim typeName As String = ObjectNamespace & "." & Providers.ProviderConfiguration.GetProviderConfiguration(ObjectProviderType).DefaultProvider
            If ObjectAssemblyName <> "" Then Return Activator.CreateInstance(Type.GetType(typeName & ", " & ObjectAssemblyName, True))
            For Each asm As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                Dim t As Type = asm.GetType(typeName)
                If t IsNot Nothing Then Return Activator.CreateInstance(t)
            Next
            Throw New TypeLoadException(typeName)
        End Function
    End Class

End Namespace

Namespace DotNetNuke.Framework.Providers

    Public Class Provider
        Public Property Name As String
        Public Property Type As String
        Public ReadOnly Property Attributes As New NameValueCollection
    End Class

    Public Class ProviderConfiguration
        Public Property DefaultProvider As String
        Public ReadOnly Property Providers As New Hashtable

        Public Shared Function GetProviderConfiguration(ByVal strProvider As String) As ProviderConfiguration
            Return CType(ConfigurationManager.GetSection("dotnetnuke/" & strProvider), ProviderConfiguration)
        End Function
    End Class

    ' <data defaultProvider="X"><providers><add name="X" type="..." attribute="..." /></providers></data>
    Public Class ProviderConfigurationHandler
        Implements IConfigurationSectionHandler

        Public Function Create(ByVal parent As Object, ByVal configContext As Object, ByVal section As XmlNode) As Object Implements IConfigurationSectionHandler.Create
            Dim config As New ProviderConfiguration
            config.DefaultProvider = section.Attributes("defaultProvider").Value
            For Each node As XmlNode In section.SelectNodes("providers/add")
                Dim p As New Provider With {.Name = node.Attributes("name").Value, .Type = node.Attributes("type").Value}
                ' Name and type land in Attributes too in this stub; DNN's Provider leaves those
                ' two out.
                For Each a As XmlAttribute In node.Attributes
                    p.Attributes.Add(a.Name, a.Value)
                Next
                config.Providers(p.Name) = p
            Next
            Return config
        End Function
    End Class

End Namespace
