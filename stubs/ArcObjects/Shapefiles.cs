// Stand-in for the shapefile format on disk: reads a shapefile into a workspace table and writes one back (NetTopologySuite.IO.Esri.Shapefile).
using System;
using System.Collections.Generic;
using System.IO;
using ESRI.ArcGIS.Geometry;
using NetTopologySuite.IO.Esri;
using NetTopologySuite.IO.Esri.Dbf;
using NetTopologySuite.IO.Esri.Dbf.Fields;
using NetTopologySuite.IO.Esri.Shapefiles.Writers;

namespace ESRI.ArcGIS.Geodatabase
{
    internal static class Shapefiles
    {
        // The table gets FID, Shape and the dBASE fields, in that order, as the format lists them.
        public static void Read(Workspace ws, string name, string file)
        {
            using (var reader = Shapefile.OpenRead(file))
            {
                var fields = new Fields();
                fields.AddField(new Field { Name = "FID", Type = esriFieldType.esriFieldTypeOID, Length = 4 });
                // Any shape type but plain Point and PolyLine is read as polygon here, multipoint
                // and the Z and M kinds included, while ArcGIS keeps each file's own type.
                var shapeType = reader.ShapeType == ShapeType.Point ? esriGeometryType.esriGeometryPoint
                    : reader.ShapeType == ShapeType.PolyLine ? esriGeometryType.esriGeometryPolyline : esriGeometryType.esriGeometryPolygon;
                fields.AddField(new Field { Name = "Shape", Type = esriFieldType.esriFieldTypeGeometry, GeometryType = shapeType });
                foreach (var f in reader.Fields)
                {
                    var field = new Field { Name = f.Name, Length = f.Length };
                    field.Type = f.FieldType == DbfType.Character ? esriFieldType.esriFieldTypeString
                        : f.FieldType == DbfType.Date ? esriFieldType.esriFieldTypeDate
                        : f.FieldType == DbfType.Logical ? esriFieldType.esriFieldTypeSmallInteger
                        : f.NumericScale > 0 || f.FieldType == DbfType.Float ? esriFieldType.esriFieldTypeDouble : esriFieldType.esriFieldTypeInteger;
                    fields.AddField(field);
                }
                var table = ws.Create(name, fields, "Shape", false);
                var values = new object[fields.FieldCount];
                while (reader.Read())
                {
                    values[1] = reader.Geometry == null || reader.Geometry.IsEmpty ? null : Nts.FromNts(reader.Geometry, null);
                    for (int i = 0; i < reader.Fields.Count; i++) values[i + 2] = reader.Fields[i].Value ?? DBNull.Value;
                    table.InsertValues(values);
                }
            }
        }

        static NetTopologySuite.Geometries.Geometry Empty(ShapeType type)
        {
            return type == ShapeType.Point ? (NetTopologySuite.Geometries.Geometry)NetTopologySuite.Geometries.Point.Empty
                : type == ShapeType.PolyLine ? (NetTopologySuite.Geometries.Geometry)NetTopologySuite.Geometries.MultiLineString.Empty : NetTopologySuite.Geometries.MultiPolygon.Empty;
        }

        public static void Write(GdbTable table, string file)
        {
            var fields = new List<DbfField>();
            var columns = new List<int>();
            for (int i = 0; i < table.FieldList.FieldCount; i++)
            {
                IField f = table.FieldList[i];
                DbfField dbf;
                switch (f.Type)
                {
                    case esriFieldType.esriFieldTypeString: dbf = DbfField.Create(f.Name, typeof(string)); break;
                    case esriFieldType.esriFieldTypeSmallInteger:
                    case esriFieldType.esriFieldTypeInteger: dbf = DbfField.Create(f.Name, typeof(int)); break;
                    case esriFieldType.esriFieldTypeSingle:
                    case esriFieldType.esriFieldTypeDouble: dbf = DbfField.Create(f.Name, typeof(double)); break;
                    case esriFieldType.esriFieldTypeDate: dbf = DbfField.Create(f.Name, typeof(DateTime)); break;
                    default: continue;
                }
                fields.Add(dbf);
                columns.Add(i);
            }
            var type = table.GeometryType == esriGeometryType.esriGeometryPoint ? ShapeType.Point
                : table.GeometryType == esriGeometryType.esriGeometryPolyline ? ShapeType.PolyLine : ShapeType.Polygon;
            using (var writer = Shapefile.OpenWrite(file, new ShapefileWriterOptions(type, fields.ToArray())))
                foreach (var row in table.Rows(null))
                {
                    var shape = row.Shape;
                    // A feature without a shape is written with an empty one of the file's type (a null shape record).
                    writer.Geometry = shape == null || shape.IsEmpty ? Empty(type) : Nts.ToNts(shape);
                    for (int i = 0; i < columns.Count; i++)
                    {
                        object v = row.Values[columns[i]];
                        writer.Fields[i].Value = v is DBNull ? null : Convert.ChangeType(v, TypeOf(fields[i]));
                    }
                    writer.Write();
                }
        }

        private static Type TypeOf(DbfField f)
        {
            switch (f.FieldType)
            {
                case DbfType.Character: return typeof(string);
                case DbfType.Date: return typeof(DateTime);
                case DbfType.Numeric: return f.NumericScale > 0 ? typeof(double) : typeof(int);
                default: return typeof(double);
            }
        }
    }
}
