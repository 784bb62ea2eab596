// Stand-in for the host plug-in base's property bag (KernelManageObject.CLMManageObject): the host
// applies a JSON bag of named values to a page object. The base takes the placement keys; a page
// object overrides ApplyPropertyBagToObject for its own keys (BelreRio's Constants.ProprietiesNames).
using LitJson;

namespace KernelManageObject
{
    public abstract partial class CLMManageObject
    {
        /// <summary>Applies a bag such as {"X":"10","TextText":"..."} to the object; a value "NULL" is left out.</summary>
        public void ApplyPropertyBag(string json)
        {
            JsonData data = JsonMapper.ToObject(json);
            ApplyPropertyBagToObject(ref data);
        }

        /// <summary>X, Y, W and H place the object on its wrapper.</summary>
        protected virtual void ApplyPropertyBagToObject(ref JsonData jsonDataContent)
        {
            if (!(m_privateobjectwrp is LMHypKernelWrp11.CLMObject obj)) return;
            JsonData bag = jsonDataContent;
            int Value(string key, int current) =>
                bag.ContainsKey(key) && int.TryParse(bag[key].ToString(), out int v) ? v : current;
            obj.x = Value("X", obj.x);
            obj.y = Value("Y", obj.y);
            obj.w = Value("W", obj.w);
            obj.h = Value("H", obj.h);
        }
    }
}
