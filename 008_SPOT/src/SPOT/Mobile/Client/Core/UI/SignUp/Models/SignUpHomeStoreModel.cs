using System;

namespace SPOT.Mobile.Client.Core.UI.SignUp.Models
{
    public class SignUpHomeStoreModel
    {
        public Guid StoreId { get; set; }
    }
}
