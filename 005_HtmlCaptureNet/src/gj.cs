using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks with one to four arguments of the same type; the Veto forms take a ref bool flag.
/// </summary>
internal delegate void BvCallback(Node p0);
internal delegate void FvQuadCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void McTripleCallback(Node p0, Node p1, Node p2);
internal delegate void AhTripleCallbackB(Node p0, Node p1, Node p2);
internal delegate void AgTripleCallbackB(Node p0, Node p1, Node p2);
internal delegate void CzVetoCallback(SceneView p0, ref bool p1);
internal delegate void AhQuadCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void NkCallback(Node p0);
internal delegate void BvQuadCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void FvTripleCallbackB(Node p0, Node p1, Node p2);
