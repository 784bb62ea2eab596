using Syteren.HtmlCaptureNet;

internal delegate void XmlNodeBaseChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void DoubleCallbackD(double p0);
/// <summary>
/// Event callbacks for downloads, redirects and frame events registered on IBrowser.
/// </summary>
internal delegate void DownloadCallback(object p0, RenderEventArgs p1);
internal delegate void CanvasPanelPaintCallback(double p0);
internal delegate void RedirectCallback(object p0, TextEventArgs p1);
/// <summary>
/// Callback with no argument that returns a T0.
/// </summary>
internal delegate T0 ResultCallback<T0>();
internal delegate void Node2ChildMovedCallback(Node p0, Node p1, Node p2, Node p3);
internal delegate void Document3ValidatedCallback(SceneView p0);
internal delegate void SceneViewChangedCallback(SceneView p0);
internal delegate void VoidCallback();
internal delegate void ChartPanelRenderedCallback(double p0);
internal delegate void DiagramValidatingCallback(SceneView p0, ref bool p1);
internal delegate void FrameEventCallback(object p0, IndexEventArgs p1);
