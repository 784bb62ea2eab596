namespace LMWebCreatorCommon.ParameterAttributes
{
    // The namespace that property classes import for their parameter attributes; the attributes
    // they use today come from System.ComponentModel.
    internal static class ParameterAttributesNamespace
    {
    }
}
