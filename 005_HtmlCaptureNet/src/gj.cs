using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks with one to four arguments of the same type; the Validating forms take a ref bool flag.
/// </summary>
internal delegate void TreeNodeChangedCallback(Node p0);
internal delegate void FvQuadCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void NodeChildRemovedCallback(Node p0, Node p1, Node p2);
internal delegate void DocumentNodeRemovedCallback(Node p0, Node p1, Node p2);
internal delegate void XmlNodeBaseChildAddedCallback(Node p0, Node p1, Node p2);
internal delegate void PageCacheValidatingCallback(SceneView p0, ref bool p1);
internal delegate void DocumentNodeMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void Node2ChangedCallback(Node p0);
internal delegate void TreeNodeReplacedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void FvTripleCallbackB(Node p0, Node p1, Node p2);
