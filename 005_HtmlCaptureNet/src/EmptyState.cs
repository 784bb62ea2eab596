/// <summary>
/// Declares a sealed internal type with no fields, methods or state.
/// </summary>
internal sealed class EmptyState {
}
