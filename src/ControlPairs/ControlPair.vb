' Groups two Control references into one serializable value type.
Namespace ControlPairs
<System.SerializableAttribute> _
Friend Structure ControlPair
    Public FirstControl As Control
    Public SecondControl As Control
End Structure
End Namespace
