internal delegate void AgQuadCallback(XmlNodeBase p0, XmlNodeBase p1, XmlNodeBase p2, XmlNodeBase p3);
internal delegate void DoubleCallbackD(double p0);
/// <summary>
/// Event callbacks for downloads, redirects and frame events registered on IBrowser.
/// </summary>
internal delegate void DkEventCallback(object p0, RenderEventArgs p1);
internal delegate void DoubleCallbackE(double p0);
internal delegate void JcEventCallback(object p0, TextEventArgs p1);
/// <summary>
/// Callback with no argument that returns a T0.
/// </summary>
internal delegate T0 ResultCallback<T0>();
internal delegate void NkQuadCallback(Node2 p0, Node2 p1, Node2 p2, Node2 p3);
internal delegate void MjCallback(Document3 p0);
internal delegate void MvCallback(SceneView p0);
internal delegate void VoidCallback();
internal delegate void DoubleCallbackC(double p0);
internal delegate void GgVetoCallback(Diagram p0, ref bool p1);
internal delegate void MmEventCallback(object p0, IndexEventArgs p1);
