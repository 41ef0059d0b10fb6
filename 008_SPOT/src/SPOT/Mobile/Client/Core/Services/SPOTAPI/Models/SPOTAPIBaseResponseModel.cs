/*
 * Shared response envelope: a version, a Failed flag and a message in plain, detailed and HTML
 * forms. The generic subclass adds a typed ReturnObject, so each call can reuse the envelope with
 * its own payload type.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SPOTAPIBaseResponseModel
    {
        public string Version { get; set; }
        public string Message { get; set; }
        public string MessageDetails { get; set; }
        public string MessageHtml { get; set; }
        public bool Failed { get; set; }
    }
    
    public class SPOTAPIBaseResponseModel<T> : SPOTAPIBaseResponseModel
    {
        public T ReturnObject { get; set; }
    }
}
