// Stands in for Android's org.json (Mono.Android): a JSON object, handed on to Newtonsoft.Json.
using Newtonsoft.Json.Linq;

namespace Org.Json
{
    public class JSONObject
    {
        readonly JObject json;

        public JSONObject(string jsonText)
        {
            json = JObject.Parse(jsonText);
        }

        public override string ToString() => json.ToString(Newtonsoft.Json.Formatting.None);
    }
}
