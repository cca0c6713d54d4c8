// PriteRo's FTDIReceiver (012) drives the RF receiver class of this library.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("PriteRo")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("LT.Tests")]
