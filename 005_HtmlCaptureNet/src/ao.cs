/// <summary>
/// Callback with three ConfigElement arguments.
/// </summary>
internal delegate void FvTripleCallback(ConfigElement p0, ConfigElement p1, ConfigElement p2);
