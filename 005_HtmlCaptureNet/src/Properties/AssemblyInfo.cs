// The tests reach the library's internal option, proxy and browser classes.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("HtmlCaptureNet.Tests")]
