Namespace Segments

End Namespace
