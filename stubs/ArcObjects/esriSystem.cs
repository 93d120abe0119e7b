// Stand-in for the host API namespace ESRI.ArcGIS.esriSystem (identifiers, property sets, streams, progress).
using System;
using System.Collections.Generic;
using System.IO;

namespace ESRI.ArcGIS.esriSystem
{
    public enum esriDrawPhase { esriDPGeography = 1, esriDPAnnotation = 2, esriDPSelection = 4 }
    public enum esriExtensionState { esriESEnabled = 1, esriESDisabled = 2, esriESUnavailable = 4 }

    public struct tagRECT { public int left; public int top; public int right; public int bottom; }

    public interface IUID { object Value { get; set; } }

    public class UID : IUID
    {
        /// <summary>
        /// Any object is stored as given in this stub, while the ArcObjects UID rejects a value
        /// that is not a GUID or ProgID.
        /// </summary>
        public object Value { get; set; }
    }

    public class UIDClass : UID { }

    public interface IClone { IClone Clone(); }

    public interface IEnumVariantSimple
    {
        object Next();
        void Reset();
    }

    public interface IExtension
    {
        string Name { get; }
        void Startup(ref object initializationData);
        void Shutdown();
    }

    public interface IExtensionConfig
    {
        string Description { get; }
        string ProductName { get; }
        esriExtensionState State { get; set; }
    }

    public interface IName { object Open(); }

    public interface IPersistVariant
    {
        UID ID { get; }
        void Load(IVariantStream Stream);
        void Save(IVariantStream Stream);
    }

    public interface IVariantStream
    {
        object Read();
        void Write(object Value);
    }

    public interface IPropertySet
    {
        void SetProperty(string Name, object Value);
        object GetProperty(string Name);
    }

    public interface IPropertySet2 : IPropertySet { }

    public class PropertySet : IPropertySet2
    {
        private readonly Dictionary<string, object> m_values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public void SetProperty(string Name, object Value) { m_values[Name] = Value; }

        public object GetProperty(string Name)
        {
            object value;
            // A name that was never set gives null in this stub, unlike ArcObjects, which raises
            // an error.
            return m_values.TryGetValue(Name, out value) ? value : null;
        }
    }

    public interface ISet
    {
        int Count { get; }
        void Reset();
        object Next();
    }

    public interface IMemoryBlobStream
    {
        void LoadFromFile(string fileName);
        byte[] Bytes { get; set; }
    }

    public class MemoryBlobStream : IMemoryBlobStream
    {
        public byte[] Bytes { get; set; } = new byte[0];

        public void LoadFromFile(string fileName) { Bytes = File.ReadAllBytes(fileName); }
    }

    public interface IStepProgressor
    {
        int MaxRange { get; set; }
        int StepValue { get; set; }
        int Position { get; set; }
        string Message { get; set; }
        void Step();
        void Show();
    }

    public interface ITrackCancel { }
}
