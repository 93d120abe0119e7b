// Stand-in for the host API helper namespace ESRI.ArcGIS.ADF (ComReleaser).
using System;
using System.Collections.Generic;

namespace ESRI.ArcGIS.ADF
{
    public class ComReleaser : IDisposable
    {
        private readonly List<object> m_objects = new List<object>();

        public void ManageLifetime(object o) { m_objects.Add(o); }

        public void Dispose()
        {
            // Disposes IDisposable objects only; ArcObjects releases COM references.
            foreach (object o in m_objects)
                (o as IDisposable)?.Dispose();
            m_objects.Clear();
        }
    }
}

namespace ESRI.ArcGIS.ADF.BaseClasses
{
}
