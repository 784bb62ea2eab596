/*
 * Declares internal delegate types that differ only in their parameters: one, three or four Node
 * values; a SceneView alone or with a ref bool; a single double; an object sender with an
 * event-args value; no arguments; and three generic shapes. Many names share one signature, but C#
 * treats each delegate as its own type. A method group converts to any of them, yet an instance of
 * one cannot be assigned to another without wrapping it.
 */
using Syteren.HtmlCaptureNet;

/// <summary>
/// Callback with three Node arguments.
/// </summary>
internal delegate void FvTripleCallback(Node p0, Node p1, Node p2);

/// <summary>
/// Same signature as FvTripleCallback. To turn an instance of one into the other, wrap it, as in
/// new NodeChildInsertedCallback(existing.Invoke).
/// </summary>
internal delegate void NodeChildInsertedCallback(Node p0, Node p1, Node p2);
internal delegate void NodeChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
/// <summary>
/// The bool is passed by ref, so a handler's assignment is visible to the caller after the call. In
/// a multicast chain each handler sees the value the previous one left, and the last write wins.
/// </summary>
internal delegate void SceneViewValidatingCallback(SceneView p0, ref bool p1);

internal delegate void XmlNodeBaseChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void DoubleCallbackD(double p0);
/// <summary>
/// Has the (sender, event args) shape of a .NET event handler, but is its own type, so it does not
/// convert implicitly to EventHandler&lt;RenderEventArgs&gt;.
/// </summary>
internal delegate void DownloadCallback(object p0, RenderEventArgs p1);
internal delegate void CanvasPanelPaintCallback(double p0);
internal delegate void RedirectCallback(object p0, TextEventArgs p1);
/// <summary>
/// Takes no arguments and returns T0, so ResultCallback&lt;int&gt; yields an int.
/// </summary>
internal delegate T0 ResultCallback<T0>();
internal delegate void Node2ChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void Document3ValidatedCallback(SceneView p0);
internal delegate void SceneViewChangedCallback(SceneView p0);
/// <summary>
/// Same shape as System.Action, though a distinct type.
/// </summary>
internal delegate void VoidCallback();
internal delegate void ChartPanelRenderedCallback(double p0);
internal delegate void DiagramValidatingCallback(SceneView p0, ref bool p1);
internal delegate void FrameEventCallback(object p0, IndexEventArgs p1);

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

internal delegate void CaptureDocumentValidatingCallback(SceneView p0, ref bool p1);
internal delegate void Node2ChildRemovedCallback(Node p0, Node p1, Node p2);
internal delegate void DokumentListeValidatingCallback(SceneView p0, ref bool p1);
internal delegate void XmlNodeBaseChangedCallback(Node p0);
internal delegate void TreeNodeMovedCallback(Node p0, Node p1, Node p2);
internal delegate void TreeNodeRemovedCallback(Node p0, Node p1, Node p2);
/// <summary>
/// The return type comes first among the type parameters: GenericFuncCallback&lt;bool, string,
/// int&gt; takes (string, int) and returns bool, the reverse of the Func&lt;string, int, bool&gt;
/// order.
/// </summary>
internal delegate T0 GenericFuncCallback<T0, T1, T2>(T1 p0, T2 p1);
internal delegate void DokumentListeRefreshedCallback(SceneView p0);
/// <summary>
/// T0 is the first parameter and T1 the second; nothing is returned.
/// </summary>
internal delegate void GenericPairCallback<T0, T1>(T0 p0, T1 p1);
internal delegate void CaptureDocumentRefreshedCallback(SceneView p0);
internal delegate void DocumentNodeChangedCallback(Node p0);
internal delegate void NodeValueChangedCallback(Node p0);
internal delegate void BufferedPanelRenderedCallback(double p0);
internal delegate void NavigateErrorCallback(object p0, ItemEventArgs p1);
internal delegate void Node2ChildInsertedCallback(Node p0, Node p1, Node p2);
internal delegate void ContentPanelNotifyCallback(double p0);
internal delegate void DiagramChangedCallback(SceneView p0);
internal delegate void FvCallback(Node p0);
internal delegate void PageCacheChangedCallback(SceneView p0);
/// <summary>
/// The return type again comes first: GenericResultCallback&lt;string, int&gt; takes an int and
/// returns a string.
/// </summary>
internal delegate T0 GenericResultCallback<T0, T1>(T1 p0);
internal delegate void Document3ValidatingCallback(SceneView p0, ref bool p1);
internal delegate void ScenePanelContentChangedCallback(double p0);
internal delegate void DocumentNodeInsertedCallback(Node p0, Node p1, Node p2);
internal delegate void XmlNodeBaseChildRemovedCallback(Node p0, Node p1, Node p2);
