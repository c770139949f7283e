Imports System.Xml.Serialization


''' <summary>
''' Each member names the XML element for one branch of the deliverable attribute-set choice;
''' IncludeInSchema False keeps it out of schemas.
''' </summary>
<Serializable(), _
 XmlType(Namespace:="http://www.fi2.se/schemas/1.3", IncludeInSchema:=False), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.17929")> _
Public Enum ItemChoiceType2
    fi2deliverable_attrsetid
    fi2deliverable_attrsetref
    fi2deliverable_attrseturl
End Enum

<Serializable(), _
 XmlType(Namespace:="http://www.fi2.se/schemas/1.3", IncludeInSchema:=False), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.17929")> _
Public Enum StructureChoiceType
    fi2deliverable_structuredescription
    fi2deliverable_structureclass
    fi2deliverable_structureurl
End Enum
