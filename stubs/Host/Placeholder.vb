' Stand-in of the BricsCAD host API (not the vendor's code): placeholder.
Namespace Bricscad.ApplicationServices
End Namespace
