' Defines the XML shapes for deserializing a variants catalog: a VARIANTS root holding a T_CATALOG
' list of RSR_S_PARA_CATALOG entries, each mapped to three string fields.
Imports System.Xml.Serialization

Public Class BExVarDeSer
    <XmlRoot("VARIANTS")> _
    Public Structure BExDeSer_VariantCatalog
        <XmlArray("T_CATALOG"), XmlArrayItem("RSR_S_PARA_CATALOG")> Public Variants() As BExDeSer_Variant
    End Structure

    Public Structure BExDeSer_Variant
        <XmlElement(ElementName:="PARAMNM", IsNullable:=False)> Public Paramnm As String
        <XmlElement(ElementName:="TXTLG", IsNullable:=True)> Public TxtLg As String
        <XmlElement(ElementName:="PERSONAL", IsNullable:=True)> Public Personal As String
    End Structure
End Class
