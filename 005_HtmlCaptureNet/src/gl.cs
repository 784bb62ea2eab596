/// <summary>
/// Callbacks of one to three arguments; NavigateErrorCallback is the one SnapShooter registers for
/// load errors.
/// </summary>
internal delegate void DpVetoCallback(CaptureDocument p0, ref bool p1);
internal delegate void NkTripleCallback(Node2 p0, Node2 p1, Node2 p2);
internal delegate void NdVetoCallback(CaptureSurface p0, ref bool p1);
internal delegate void AgCallback(XmlNodeBase p0);
internal delegate void BvTripleCallback(TreeNode p0, TreeNode p1, TreeNode p2);
internal delegate void BvTripleCallbackB(TreeNode p0, TreeNode p1, TreeNode p2);
/// <summary>
/// Generic callback returning T0 from two arguments.
/// </summary>
internal delegate T0 GenericFuncCallback<T0, T1, T2>(T1 p0, T2 p1);
internal delegate void SingleNdCallback(CaptureSurface p0);
internal delegate void GenericPairCallback<T0, T1>(T0 p0, T1 p1);
internal delegate void DpCallback(CaptureDocument p0);
internal delegate void AhCallback(DocumentNode p0);
internal delegate void McCallback(Node p0);
internal delegate void DoubleCallbackA(double p0);
internal delegate void NavigateErrorCallback(object p0, ItemEventArgs p1);
internal delegate void NkTripleCallbackB(Node2 p0, Node2 p1, Node2 p2);
internal delegate void DoubleCallbackB(double p0);
internal delegate void GgCallback(Diagram p0);
internal delegate void FvCallback(ConfigElement p0);
internal delegate void CzCallback(PageCache p0);
internal delegate T0 GenericResultCallback<T0, T1>(T1 p0);
internal delegate void MjVetoCallback(Document3 p0, ref bool p1);
internal delegate void DoubleCallbackF(double p0);
internal delegate void AhTripleCallback(DocumentNode p0, DocumentNode p1, DocumentNode p2);
internal delegate void AgTripleCallback(XmlNodeBase p0, XmlNodeBase p1, XmlNodeBase p2);
