using Syteren.HtmlCaptureNet;

/// <summary>
/// Callbacks of one to three arguments; NavigateErrorCallback is the one SnapShooter registers for
/// load errors.
/// </summary>
internal delegate void DpVetoCallback(SceneView p0, ref bool p1);
internal delegate void NkTripleCallback(Node p0, Node p1, Node p2);
internal delegate void NdVetoCallback(SceneView p0, ref bool p1);
internal delegate void AgCallback(Node p0);
internal delegate void BvTripleCallback(Node p0, Node p1, Node p2);
internal delegate void BvTripleCallbackB(Node p0, Node p1, Node p2);
/// <summary>
/// Generic callback returning T0 from two arguments.
/// </summary>
internal delegate T0 GenericFuncCallback<T0, T1, T2>(T1 p0, T2 p1);
internal delegate void SingleNdCallback(SceneView p0);
internal delegate void GenericPairCallback<T0, T1>(T0 p0, T1 p1);
internal delegate void DpCallback(SceneView p0);
internal delegate void AhCallback(Node p0);
internal delegate void McCallback(Node p0);
internal delegate void DoubleCallbackA(double p0);
internal delegate void NavigateErrorCallback(object p0, ItemEventArgs p1);
internal delegate void NkTripleCallbackB(Node p0, Node p1, Node p2);
internal delegate void DoubleCallbackB(double p0);
internal delegate void GgCallback(SceneView p0);
internal delegate void FvCallback(Node p0);
internal delegate void CzCallback(SceneView p0);
internal delegate T0 GenericResultCallback<T0, T1>(T1 p0);
internal delegate void MjVetoCallback(SceneView p0, ref bool p1);
internal delegate void DoubleCallbackF(double p0);
internal delegate void AhTripleCallback(Node p0, Node p1, Node p2);
internal delegate void AgTripleCallback(Node p0, Node p1, Node p2);
