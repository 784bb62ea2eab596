using Syteren.HtmlCaptureNet;

/// <summary>
/// Callback with three ConfigElement arguments.
/// </summary>
internal delegate void FvTripleCallback(Node p0, Node p1, Node p2);
