// Stand-in for the ACSvc control's event source (its connection point): there is no COM here.
// FindConnectionPoint answers only the IID of _DACSvcEvents; Advise and Unadvise keep the sinks by
// cookie; RaiseClientDoCmd raises ClientDoCmd on every advised sink, as the control does.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace ACSvcLib.Stubs
{
    public sealed class ACSvcEventSource : IConnectionPointContainer, IConnectionPoint
    {
        public readonly SortedDictionary<int, object> Sinks = new SortedDictionary<int, object>();
        public int Lookups;
        private int nextCookie;

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(_DACSvcEvents).GUID)
            {
                throw new COMException("CONNECT_E_NOCONNECTION", unchecked((int)0x80040200));
            }
            Lookups++;
            ppCP = this;
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotImplementedException();
        }

        public void GetConnectionInterface(out Guid pIID)
        {
            pIID = typeof(_DACSvcEvents).GUID;
        }

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
        {
            ppCPC = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++nextCookie;
            Sinks.Add(pdwCookie, pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            if (!Sinks.Remove(dwCookie))
            {
                throw new COMException("CONNECT_E_NOCONNECTION", unchecked((int)0x80040200));
            }
        }

        public void EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotImplementedException();
        }

        /// <summary>Raises ClientDoCmd on every advised sink and returns what the last one wrote.</summary>
        public int RaiseClientDoCmd(string strCmd, object cmdData, out object respData)
        {
            int respCode = 0;
            respData = null;
            foreach (object sink in new List<object>(Sinks.Values))
            {
                ((_DACSvcEvents)sink).ClientDoCmd(strCmd, ref cmdData, ref respCode, ref respData);
            }
            return respCode;
        }
    }
}
