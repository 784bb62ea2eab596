/// <summary>
/// Callbacks with one to four arguments of the same type; the Veto forms take a ref bool flag.
/// </summary>
internal delegate void BvCallback(TreeNode p0);
internal delegate void FvQuadCallback(ConfigElement p0, ConfigElement p1, ConfigElement p2, ConfigElement p3);
internal delegate void McTripleCallback(Node p0, Node p1, Node p2);
internal delegate void AhTripleCallbackB(DocumentNode p0, DocumentNode p1, DocumentNode p2);
internal delegate void AgTripleCallbackB(XmlNodeBase p0, XmlNodeBase p1, XmlNodeBase p2);
internal delegate void CzVetoCallback(PageCache p0, ref bool p1);
internal delegate void AhQuadCallback(DocumentNode p0, DocumentNode p1, DocumentNode p2, DocumentNode p3);
internal delegate void NkCallback(Node2 p0);
internal delegate void BvQuadCallback(TreeNode p0, TreeNode p1, TreeNode p2, TreeNode p3);
internal delegate void FvTripleCallbackB(ConfigElement p0, ConfigElement p1, ConfigElement p2);
