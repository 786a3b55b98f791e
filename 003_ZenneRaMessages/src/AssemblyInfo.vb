Imports System.Reflection

' General Information about an assembly is controlled through the following 
' set of attributes. Change these attribute values to modify the information
' associated with an assembly.

<Assembly: AssemblyTitle("ZenneRa Message Utility Library")>
<Assembly: AssemblyDescription("A library to define the messaging interface of ZenneRa Configuration files")>
<Assembly: AssemblyCompany("Example Technologies")> 

' This attribute is used to mark an assembly as CLS compliant.  You should use
' this attribute if you intend your library to be used by many languages
<Assembly: CLSCompliant(True)>

' Version information for an assembly consists of the following four values:
'
'      Major Version
'      Minor Version 
'      Build Number
'      Revision
'
' You can specify all the values or you can use the default the Revision and 
' Build Numbers by using the '*' as shown below.

<Assembly: AssemblyVersion("1.0.0.13")>
