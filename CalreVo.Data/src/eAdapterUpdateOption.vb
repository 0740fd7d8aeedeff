
''' <summary>
''' Offers three choices, Ignore, ChangeStatus and Cancel, numbered zero to two.
''' </summary>
Public Enum eAdapterUpdateOption

 Ignore = 0
 ChangeStatus = 1
 Cancel = 2

End Enum
