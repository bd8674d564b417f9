' Selected follows the provider's chosen furnace; Fixed keeps an explicit index.
Namespace GalraNix
Public Enum UpdateMethod
    Selected
    Fixed
End Enum
End Namespace
