using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks of one to three arguments; NavigateErrorCallback is the one SnapShooter registers for
/// load errors.
/// </summary>
internal delegate void CaptureDocumentValidatingCallback(SceneView p0, ref bool p1);
internal delegate void Node2ChildRemovedCallback(Node p0, Node p1, Node p2);
internal delegate void DokumentListeValidatingCallback(SceneView p0, ref bool p1);
internal delegate void XmlNodeBaseChangedCallback(Node p0);
internal delegate void TreeNodeMovedCallback(Node p0, Node p1, Node p2);
internal delegate void TreeNodeRemovedCallback(Node p0, Node p1, Node p2);
/// <summary>
/// Generic callback returning T0 from two arguments.
/// </summary>
internal delegate T0 GenericFuncCallback<T0, T1, T2>(T1 p0, T2 p1);
internal delegate void DokumentListeRefreshedCallback(SceneView p0);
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
internal delegate T0 GenericResultCallback<T0, T1>(T1 p0);
internal delegate void Document3ValidatingCallback(SceneView p0, ref bool p1);
internal delegate void ScenePanelContentChangedCallback(double p0);
internal delegate void DocumentNodeInsertedCallback(Node p0, Node p1, Node p2);
internal delegate void XmlNodeBaseChildRemovedCallback(Node p0, Node p1, Node p2);
