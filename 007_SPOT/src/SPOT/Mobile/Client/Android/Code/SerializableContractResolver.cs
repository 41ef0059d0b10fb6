/*
 * A Json.NET resolver that writes objects member by member. CreateProperties un-ignores each
 * property except the five Java peer names listed in the constructor. CreateContract replaces any
 * string contract with an object contract, so such types are serialized as objects instead of as
 * one string.
 */
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace SPOT.Mobile.Client.Android.Code
{
    public class SerializableContractResolver : DefaultContractResolver
    {
        private readonly List<string> _javaObjectBaseProperty;

        protected override IList<JsonProperty> CreateProperties(System.Type type, MemberSerialization memberSerialization)
        {
            var props = base.CreateProperties(type, memberSerialization);
            // Properties whose names are in the list keep whatever Ignored value the base resolver
            // gave them.
            foreach (var property in props)
                if (_javaObjectBaseProperty.All(r => r != property.PropertyName))
                    property.Ignored = false;

            return props;
        }

        protected override JsonContract CreateContract(
            System.Type objectType)
        {
            var contract = base.CreateContract(objectType);

            if (contract is JsonStringContract)
            {
                return CreateObjectContract(objectType);
            }

            return contract;
        }

        public SerializableContractResolver()
        {
            // Names of members on Java-bound objects that are left as the base resolver set them.
            _javaObjectBaseProperty = new List<string>
            {
                "JniIdentityHashCode",
                "PeerReference",
                "JniPeerMembers",
                "Handle",
                "Class"
            };
        }
    }
}
