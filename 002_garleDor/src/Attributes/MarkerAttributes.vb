Imports System.Runtime.InteropServices

Namespace Attributes
''' <summary>
''' Marker attributes: they carry no data; the data forms, the database layer, the chart
''' configuration and the optimizer look for them on a property.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HideFormMemberAttribute : Inherits System.Attribute
End Class

''' <summary>
''' None of these classes declares AttributeUsage, so each takes the default. It may be placed on
''' any target, at most once per target, and is inherited by derived classes and overriding members.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ShowDatabaseFieldAttribute : Inherits System.Attribute
End Class

''' <summary>
''' Only presence carries meaning, so code tests for it with IsDefined or GetCustomAttributes. On a
''' PropertyInfoShell, those calls read the source property's attributes.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HideDatabaseFieldAttribute : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HidesAtChartConfigurationAttribute : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class ReservedHiddenUntilShownAttribute : Inherits System.Attribute
End Class

''' <summary>
''' There is no constructor argument, so it is applied bare, as OptimizationDenied between angle
''' brackets.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class OptimizationDeniedAttribute : Inherits System.Attribute
End Class

''' <summary>
''' This class and SerializeComplexObject lack the Attribute suffix, so they are applied by their
''' full class names.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class HideSettingFromAddinAutoTitleDisplay : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class StrategyWeightingPropertyAttribute : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class FormDisplayTriggerAttribute : Inherits System.Attribute
End Class

''' <summary>
''' Like the others it has no properties, so it cannot carry a setting such as a condition; it is
''' either present or absent.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class FormDisplayReadonlyAttribute : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class GeneratesCustomListOnDataFormAttribute : Inherits System.Attribute
End Class

<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class DataFormGenerateMulitplePropertiesAttribute : Inherits System.Attribute
End Class

''' <summary>
''' These markers are Serializable and COM-visible like the rest, but they expose no members beyond
''' System.Attribute's.
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class DataFormImagePerPropertyAttribute : Inherits System.Attribute
End Class

''' <summary>
''' On a property whose type derives from SuperSubBaseAbstract: SaveShallow writes it as a child
''' element and Load reads it back (ISupportSerializationForComplexObjects objects only).
''' </summary>
<System.Serializable(), ComVisible(True), ClassInterface(ClassInterfaceType.AutoDual)>
Public Class SerializeComplexObject : Inherits System.Attribute
End Class
End Namespace
