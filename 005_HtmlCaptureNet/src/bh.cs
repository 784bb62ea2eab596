using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks taking three or four Node arguments, or a SceneView with a ref bool flag.
/// </summary>
internal delegate void McTripleCallbackB(Node p0, Node p1, Node p2);
internal delegate void McQuadCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void MvVetoCallback(SceneView p0, ref bool p1);
