using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks taking three or four Node arguments, or a SceneView with a ref bool flag.
/// </summary>
internal delegate void NodeChildInsertedCallback(Node p0, Node p1, Node p2);
internal delegate void NodeChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void SceneViewValidatingCallback(SceneView p0, ref bool p1);
