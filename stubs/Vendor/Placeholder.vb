Namespace Stubs
End Namespace
