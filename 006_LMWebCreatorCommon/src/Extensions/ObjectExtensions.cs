/*
 * Reads any object's public "Tag" property by reflection and returns it cast to T, or null when
 * the value is another type.
 */
using System.Reflection;

namespace LMWebCreatorCommon.Extensions
{
  public static class ObjectExtensions
  {
    public static T GetTag<T>(this object obj) where T : class
    {
      var prop = obj?.GetType().GetProperty("Tag");
      if (prop == null)
        throw new System.NotImplementedException($"Type doesn't have a Tag property: {obj.GetType().Name}");
      return prop.GetValue(obj) as T;
    }
  }
}
