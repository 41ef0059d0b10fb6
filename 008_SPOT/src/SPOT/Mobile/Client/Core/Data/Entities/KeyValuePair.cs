/*
 * Generic key/value row; Key is the primary key, so each key holds one string.
 */
using System;
using System.Collections.Generic;
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class KeyValuePair
    {
        [PrimaryKey]
        public String Key { get; set; }

        public String StringValue { get; set; }


    }
}
