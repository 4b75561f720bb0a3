Option Explicit On

Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.Application
Imports System.Xml
Imports System.Xml.NameTable
Imports System.Xml.Schema

#Region "Legal XML Related Enumerations"
''' <summary>
''' Unnumbered members count from zero in declaration order, so Yes is 0 and No is 1; reordering
''' members changes any cast or stored value.
''' </summary>
Public Enum Empty
    Yes
    No
End Enum

Public Enum ValidateQuickMethod
    DOM
    SAX
End Enum

Public Enum xmlDebugApp
    Notepad
    InternetExplorer
    CustomDebugApp
    XMLSpy
End Enum

Public Enum xmlEncodingFormat
    ePreserve
    eNone
    eUtf8
    eUtf16
End Enum

Public Enum xmlOutputFormat
    ComplexXMLGlobal
    ComplexXMLLocal
    SimpleXML
End Enum
#End Region
