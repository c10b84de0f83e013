/*
 * Holds the in-memory model of map layers and copies it. A layer carries its settings, its
 * permission flags and an ArrayList of boxed entity structs. Each entity carries drawing and label
 * styles, an attribute list and two point lists, one WGS and one local, read together by index.
 * The clone methods copy values field by field and give the copy new ArrayLists, so adding or
 * removing items on the copy leaves the original alone. Strings, byte arrays and attribute Data
 * objects are still shared by reference. CloneLayer clones each entity through CloneEnt, and
 * CloneEnt copies attributes and points inline rather than calling ClonePts or CloneAtr.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;

namespace QuareRo
{
    /// <summary>
    /// Has no fields. Every method builds its result only from its argument, so any instance gives
    /// the same copy.
    /// </summary>
    public class cLayers
    {
        // Keys stored in the layer files: entity draw types (eDrawType), entity styles (eStyle) and
        // plug keys (sLayer.PlugKey). Each group is matched by plain string equality.
        public const string KEY_POINT_POINT = "POINT";
        public const string KEY_POINT_WPTS = "WPTS";
        public const string KEY_POINT_SEGMENT = "SEGMENT";
        public const string KEY_POINT_ROUTE = "ROUTE";
        public const string KEY_POINT_AREA = "AREA";
        public const string KEY_POINT_AREA_EX = "AREA_EX";
        public const string KEY_POINT_RECTANGLE = "RECTANGLE";
        public const string KEY_POINT_ROUNDRECT = "ROUNDRECT";
        public const string KEY_POINT_CIRCLE = "CIRCLE";
        public const string KEY_POINT_ELLIPSE = "ELLIPSE";
        public const string KEY_POINT_POLYGON = "POLYGON";
        /// <summary>
        /// Several texts appear in more than one group: WPTS, SEGMENT, ROUTE and AREA are both
        /// point and style keys. A key string therefore means something only together with the
        /// field it was read from.
        /// </summary>
        public const string KEY_STYLE_WPTS = "WPTS";
        public const string KEY_STYLE_SEGMENT = "SEGMENT";
        public const string KEY_STYLE_ROUTE = "ROUTE";
        public const string KEY_STYLE_AREA = "AREA";
        /// <summary>
        /// Same text as KEY_POINT_ROUTE and KEY_STYLE_ROUTE, but it is compared against
        /// sLayer.PlugKey rather than against an entity field.
        /// </summary>
        public const string KEY_PLUG_ROUTE = "ROUTE";
        public const string KEY_PLUG_LANG = "LANG";

        /// <summary>
        /// Numbering starts at 1, so dPosition or lPosition on a zeroed entity (default struct)
        /// holds 0, which matches no member here.
        /// </summary>
        [Serializable]
        public enum DrawPosition
        {
            pLeftUp = 1,
            pRightUp = 2,
            pLeftDown = 3,
            pRightDown = 4,
            pCenterCenter = 5,
            pCenterUp = 6,
            pCenterDown = 7,
            pCenterLeft = 8,
            pCenterRight = 9
        }

        /// <summary>
        /// Numbering starts at 1, so the Type of a zeroed sEntAttrib, such as one made from a null
        /// list item in the clone methods, is 0 and names no type.
        /// </summary>
        [Serializable]
        public enum AtribType
        {
            aBoolean = 1,
            aByte = 2,
            aInteger = 3,
            aLong = 4,
            aSingle = 5,
            aDouble = 6,
            aString = 7,
            aByteArray = 8,
            // The same values under the names that the Visual Basic readers use.
            Boolean = aBoolean,
            Byte = aByte,
            Integer = aInteger,
            Long = aLong,
            Single = aSingle,
            Double = aDouble,
            String = aString,
            /// <summary>
            /// Each value carries two names, so turning a value back into text with Enum.ToString
            /// can give either name. Compare values as numbers, not as names.
            /// </summary>
            Byte_Array = aByteArray
        }

        /// <summary>
        /// A plain coordinate triple with no reference fields, so assignment already gives a full
        /// copy. Entities use it for their centroids.
        /// </summary>
        [Serializable]
        public struct sPoint3D
        {
            public double X;
            public double Y;
            public double Z;
        }

        /// <summary>
        /// Data is an untyped object that goes with Type. CloneAtr and the attribute loops copy
        /// only the reference, so a mutable object in Data, such as an array, stays shared between
        /// original and clone.
        /// </summary>
        [Serializable]
        public struct sEntAttrib
        {
            public int Id;
            public string Name;
            public string Tag;
            public AtribType Type;
            public object Data;
        }

        /// <summary>
        /// pAtr is a reference, so assigning one point to another shares the same attribute list.
        /// ClonePts gives the copy its own list. A null pAtr means the point has no attributes, and
        /// every clone method here keeps it null.
        /// </summary>
        [Serializable]
        public struct sEntPoint
        {
            public double X;
            public double Y;
            public double Z;
            public ArrayList pAtr;
        }

        /// <summary>
        /// Two corner pairs. The clone methods copy the four values exactly as stored and never
        /// reorder the corners.
        /// </summary>
        [Serializable]
        public struct sEntRect
        {
            public double X1;
            public double Y1;
            public double X2;
            public double Y2;
        }

        /// <summary>
        /// Holds several reference fields: eAtr, pWgsPts, pLocalPts, dImage and the strings. Plain
        /// assignment of this struct shares all of them. CloneEnt replaces the three lists with new
        /// ones but keeps dImage and the strings shared.
        /// </summary>
        [Serializable]
        public struct sEntities
        {
            public int eId;
            public string eName;
            public string eTag;
            public string eNote;
            public string eDrawType;
            public bool eVisible;
            public bool eLabelVisible;
            public string eClickAction;
            public bool eDynaSizeEnabled;
            public int eDelEntIfPtsLess;
            public ArrayList eAtr;
            //DRAWING
            public DrawPosition dPosition;
            public float dAngle;
            public double dDynaSizeMeters;
            public sDrawPen dPen;
            public sDrawPen dPenEx;
            public sDrawPen dPenEx2;
            public sBrush dBrush;
            public sBrush dBrushEx;
            public byte[] dImage;
            public sDrawText dText;
            //COORDINATES
            public ArrayList pWgsPts;
            public sEntRect pWgsRect;
            public ArrayList pLocalPts;
            public sEntRect pLocalRect;
            //LABEL DRAWING
            public DrawPosition lPosition;
            public sDrawFont lFont;
            public sBrush lFrontBrush;
            public sBrush lBackBrush;
            public sDrawPen lPen;
            public bool lDrawLabelId;
            public int lDrawAtrIndex;
            //OTHERS
            public bool eAllowMapEdit;
            //POLYGON/POLYLINE SUPPORT
            public bool lLabelInCentroid;
            public bool eClickable;
            public bool eEditable;
            public bool eSaveable;
            public bool eExportable;
            public bool ePrintable;
            public sPoint3D pWgsCentroid;
            public sPoint3D pLocalCentroid;
            public string eStyle;
            //PARAMETERS
            public string eParam1;
            public string eParam2;
        }

        [Serializable]
        public struct sDrawPen
        {
            public int Color;
            public float Width;
            public float Height;
            public int DashStyle;
            public int StartCap;
            public int EndCap;
        }

        [Serializable]
        public struct sBrush
        {
            public int Color1;
            public int Color2;
            public int Style;
        }

        [Serializable]
        public struct sDrawFont
        {
            public string Name;
            public float Size;
            public int Style;
        }

        [Serializable]
        public struct sDrawText
        {
            public sDrawFont DrawFont;
            public string DrawText;
        }

        /// <summary>
        /// Ent holds boxed sEntities values. Reading one out unboxes a copy, so changing that copy
        /// does not change the stored entity until it is written back into the list.
        /// </summary>
        [Serializable]
        public struct sLayer
        {
            public int Id;
            public string Name;
            public string Tag;
            public string Note;
            //BEHAVIOUR
            public string PlugKey;
            public byte[] PlugImage;
            public bool Visible;
            /// <summary>
            /// A nested struct, so it is copied by value along with the layer. CloneLayer still
            /// copies its three fields one by one.
            /// </summary>
            public sVisibleRange VisibleRange;
            public bool LabelVisible;
            public bool Editable;
            public bool Clickable;
            public bool IsProject;
            public int TransparentColor;
            public int EntCoordSysId;
            //ENTITIES
            public ArrayList Ent;
            //PERMISSIONS
            public bool pChangeName;
            public bool pChangeNote;
            public bool pChangeClickable;
            public bool pChangeEditable;
            public bool pCanBeSaveable;
            public bool pCanBeExportable;
            public bool pCanBeNormalWithoutPlug;
            public string pPlugNotExistAction;
            public string pLayerActivationKey;
            public string pLayerActivationAction;
            public bool pChangeVisible;
            public bool pChangeVisibleRange;
            public bool pChangeLabelVisible;
            public bool pCanBePrintable;
            //PARAMETERS
            public string Param1;
            public string Param2;
        }

        /// <summary>
        /// Plain values only. CloneLayer copies Enabled and both meters-per-pixel bounds unchanged
        /// and does not compare Min with Max.
        /// </summary>
        [Serializable]
        public struct sVisibleRange
        {
            public bool Enabled;
            public double MinMetersPerPixel;
            public double MaxMetersPerPixel;
        }

        /// <summary>
        /// No clone method covers this struct. All its fields are immutable strings, so plain
        /// assignment already gives an independent copy.
        /// </summary>
        [Serializable]
        public struct sProjectHeader
        {
            public string Name;
            public string Version;
            public string Created;
            public string Note;
        }

        /// <summary>
        /// Builds a copy that keeps every sLayer field. Its Ent is a new list filled with CloneEnt
        /// results, while PlugImage and all strings stay shared with the source. A source whose Ent
        /// is null gives a layer whose Ent is an empty list, not null.
        /// </summary>
        public cLayers.sLayer CloneLayer(cLayers.sLayer orgLayer)
        {
            // Starts from all zeros and nulls. A field added to sLayer later needs its own copy
            // line here, or the clone will quietly keep the default value.
            cLayers.sLayer Result = default;

            Result.Id = orgLayer.Id;
            Result.Name = orgLayer.Name;
            Result.Clickable = orgLayer.Clickable;
            Result.Editable = orgLayer.Editable;
            Result.IsProject = orgLayer.IsProject;
            Result.LabelVisible = orgLayer.LabelVisible;
            Result.Note = orgLayer.Note;
            Result.PlugImage = orgLayer.PlugImage;
            Result.PlugKey = orgLayer.PlugKey;
            Result.Tag = orgLayer.Tag;
            Result.TransparentColor = orgLayer.TransparentColor;
            Result.Visible = orgLayer.Visible;
            Result.VisibleRange.Enabled = orgLayer.VisibleRange.Enabled;
            Result.VisibleRange.MaxMetersPerPixel = orgLayer.VisibleRange.MaxMetersPerPixel;
            Result.VisibleRange.MinMetersPerPixel = orgLayer.VisibleRange.MinMetersPerPixel;
            Result.EntCoordSysId = orgLayer.EntCoordSysId;
            Result.pCanBeNormalWithoutPlug = orgLayer.pCanBeNormalWithoutPlug;
            Result.pCanBeSaveable = orgLayer.pCanBeSaveable;
            Result.pCanBeExportable = orgLayer.pCanBeExportable;
            Result.pChangeClickable = orgLayer.pChangeClickable;
            Result.pChangeEditable = orgLayer.pChangeEditable;
            Result.pChangeName = orgLayer.pChangeName;
            Result.pChangeNote = orgLayer.pChangeNote;
            Result.pLayerActivationAction = orgLayer.pLayerActivationAction;
            Result.pLayerActivationKey = orgLayer.pLayerActivationKey;
            Result.pPlugNotExistAction = orgLayer.pPlugNotExistAction;
            // Always a new list, even when the source has none, so callers can Add to the clone's
            // Ent without a null check.
            Result.Ent = new ArrayList();
            if (orgLayer.Ent != null)
            {
                // Count - 1 is the inclusive upper bound. For an empty list it is -1 and the loop
                // body never runs.
                var loopTo = orgLayer.Ent.Count - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    // A null entry is cloned as a zeroed entity. Its pWgsPts is null, so CloneEnt
                    // will throw on it.
                    // Each item must be a boxed sEntities. Any other type throws
                    // InvalidCastException on unboxing.
                    Result.Ent.Add(this.CloneEnt((cLayers.sEntities)(orgLayer.Ent[i] ?? default(cLayers.sEntities))));
                }
            }
            // These flags are copied after the entity loop. If CloneEnt throws for any entity, no
            // partial layer is returned.
            Result.pChangeVisible = orgLayer.pChangeVisible;
            Result.pChangeVisibleRange = orgLayer.pChangeVisibleRange;
            Result.pChangeLabelVisible = orgLayer.pChangeLabelVisible;
            Result.pCanBePrintable = orgLayer.pCanBePrintable;
            Result.Param1 = orgLayer.Param1;
            Result.Param2 = orgLayer.Param2;
            return Result;
        }

        /// <summary>
        /// Copies every sEntities field. Pens, brushes, fonts, rectangles and centroids are copied
        /// member by member, which gives the same values as struct assignment. eAtr, pWgsPts and
        /// pLocalPts are rebuilt as new lists holding copied attributes and points. dImage, the
        /// strings and each attribute's Data object remain shared with orgEnt.
        /// </summary>
        public cLayers.sEntities CloneEnt(cLayers.sEntities orgEnt)
        {
            // tmpAtr and dstAtr are reused by all three attribute loops. This is safe because each
            // Add boxes a copy and all five fields are overwritten before every Add.
            cLayers.sEntAttrib tmpAtr = default;
            cLayers.sEntAttrib dstAtr = default;
            cLayers.sEntPoint wgsPts = default, localPts = default;
            cLayers.sEntPoint dstPts = default;
            // Fields that are skipped keep their default value. eAtr in particular stays null when
            // the source has no attribute list.
            cLayers.sEntities Result = default;

            Result.dAngle = orgEnt.dAngle;
            Result.dBrush.Color1 = orgEnt.dBrush.Color1;
            Result.dBrush.Color2 = orgEnt.dBrush.Color2;
            Result.dBrush.Style = orgEnt.dBrush.Style;
            Result.dBrushEx.Color1 = orgEnt.dBrushEx.Color1;
            Result.dBrushEx.Color2 = orgEnt.dBrushEx.Color2;
            Result.dBrushEx.Style = orgEnt.dBrushEx.Style;
            Result.dDynaSizeMeters = orgEnt.dDynaSizeMeters;
            Result.dImage = orgEnt.dImage;
            Result.dPen.Color = orgEnt.dPen.Color;
            Result.dPen.DashStyle = orgEnt.dPen.DashStyle;
            Result.dPen.EndCap = orgEnt.dPen.EndCap;
            Result.dPen.Height = orgEnt.dPen.Height;
            Result.dPen.StartCap = orgEnt.dPen.StartCap;
            Result.dPen.Width = orgEnt.dPen.Width;
            Result.dPenEx.Color = orgEnt.dPenEx.Color;
            Result.dPenEx.DashStyle = orgEnt.dPenEx.DashStyle;
            Result.dPenEx.EndCap = orgEnt.dPenEx.EndCap;
            Result.dPenEx.Height = orgEnt.dPenEx.Height;
            Result.dPenEx.StartCap = orgEnt.dPenEx.StartCap;
            Result.dPenEx.Width = orgEnt.dPenEx.Width;
            Result.dPenEx2.Color = orgEnt.dPenEx2.Color;
            Result.dPenEx2.DashStyle = orgEnt.dPenEx2.DashStyle;
            Result.dPenEx2.EndCap = orgEnt.dPenEx2.EndCap;
            Result.dPenEx2.Height = orgEnt.dPenEx2.Height;
            Result.dPenEx2.StartCap = orgEnt.dPenEx2.StartCap;
            Result.dPenEx2.Width = orgEnt.dPenEx2.Width;
            Result.dPosition = orgEnt.dPosition;
            Result.dText.DrawFont.Name = orgEnt.dText.DrawFont.Name;
            Result.dText.DrawFont.Size = orgEnt.dText.DrawFont.Size;
            Result.dText.DrawFont.Style = orgEnt.dText.DrawFont.Style;
            Result.dText.DrawText = orgEnt.dText.DrawText;
            // A null attribute list stays null here, while pWgsPts and pLocalPts below always
            // become new lists.
            if (orgEnt.eAtr != null)
            {
                Result.eAtr = new ArrayList();
                var loopTo = orgEnt.eAtr.Count - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    // A null list item becomes a zeroed attribute with Id 0, a null Name and Tag,
                    // and Type 0.
                    tmpAtr = (cLayers.sEntAttrib)(orgEnt.eAtr[i] ?? default(cLayers.sEntAttrib));
                    dstAtr.Id = tmpAtr.Id;
                    dstAtr.Name = tmpAtr.Name;
                    dstAtr.Tag = tmpAtr.Tag;
                    dstAtr.Type = tmpAtr.Type;
                    dstAtr.Data = tmpAtr.Data;
                    Result.eAtr.Add(dstAtr);
                }
            }
            Result.eClickAction = orgEnt.eClickAction;
            Result.eDelEntIfPtsLess = orgEnt.eDelEntIfPtsLess;
            Result.eDrawType = orgEnt.eDrawType;
            Result.eDynaSizeEnabled = orgEnt.eDynaSizeEnabled;
            Result.eId = orgEnt.eId;
            Result.eLabelVisible = orgEnt.eLabelVisible;
            Result.eName = orgEnt.eName;
            Result.eNote = orgEnt.eNote;
            Result.eTag = orgEnt.eTag;
            Result.eVisible = orgEnt.eVisible;
            Result.lBackBrush.Color1 = orgEnt.lBackBrush.Color1;
            Result.lBackBrush.Color2 = orgEnt.lBackBrush.Color2;
            Result.lBackBrush.Style = orgEnt.lBackBrush.Style;
            Result.lDrawAtrIndex = orgEnt.lDrawAtrIndex;
            Result.lDrawLabelId = orgEnt.lDrawLabelId;
            Result.lFont.Name = orgEnt.lFont.Name;
            Result.lFont.Size = orgEnt.lFont.Size;
            Result.lFont.Style = orgEnt.lFont.Style;
            Result.lFrontBrush.Color1 = orgEnt.lFrontBrush.Color1;
            Result.lFrontBrush.Color2 = orgEnt.lFrontBrush.Color2;
            Result.lFrontBrush.Style = orgEnt.lFrontBrush.Style;
            Result.lPen.Color = orgEnt.lPen.Color;
            Result.lPen.DashStyle = orgEnt.lPen.DashStyle;
            Result.lPen.EndCap = orgEnt.lPen.EndCap;
            Result.lPen.Height = orgEnt.lPen.Height;
            Result.lPen.StartCap = orgEnt.lPen.StartCap;
            Result.lPen.Width = orgEnt.lPen.Width;
            Result.lPosition = orgEnt.lPosition;
            Result.pWgsRect.X1 = orgEnt.pWgsRect.X1;
            Result.pWgsRect.Y1 = orgEnt.pWgsRect.Y1;
            Result.pWgsRect.X2 = orgEnt.pWgsRect.X2;
            Result.pWgsRect.Y2 = orgEnt.pWgsRect.Y2;
            Result.pLocalRect.X1 = orgEnt.pLocalRect.X1;
            Result.pLocalRect.Y1 = orgEnt.pLocalRect.Y1;
            Result.pLocalRect.X2 = orgEnt.pLocalRect.X2;
            Result.pLocalRect.Y2 = orgEnt.pLocalRect.Y2;
            // Both point lists are created before the loop, so an entity with zero WGS points
            // comes out with two empty lists.
            Result.pWgsPts = new ArrayList();
            Result.pLocalPts = new ArrayList();
            // Needs pWgsPts to be non-null and pLocalPts to hold at least as many items, because
            // both lists are read with the same index i. With 3 WGS points and 2 local points, the
            // third pass throws ArgumentOutOfRangeException. Local points beyond the WGS count are
            // never copied.
            var loopTo1 = orgEnt.pWgsPts.Count - 1;
            for (int i = 0; i <= loopTo1; i++)
            {
                // A null item becomes a zeroed point whose pAtr is null.
                wgsPts = (cLayers.sEntPoint)(orgEnt.pWgsPts[i] ?? default(cLayers.sEntPoint));
                dstPts.X = wgsPts.X;
                dstPts.Y = wgsPts.Y;
                dstPts.Z = wgsPts.Z;
                // Copying attributes item by item gives the new point its own list. Without this,
                // both entities would add and remove attributes on one shared ArrayList.
                if (wgsPts.pAtr != null)
                {
                    dstPts.pAtr = new ArrayList();
                    var loopTo2 = wgsPts.pAtr.Count - 1;
                    for (int j = 0; j <= loopTo2; j++)
                    {
                        tmpAtr = (cLayers.sEntAttrib)(wgsPts.pAtr[j] ?? default(cLayers.sEntAttrib));
                        dstAtr.Id = tmpAtr.Id;
                        dstAtr.Name = tmpAtr.Name;
                        dstAtr.Tag = tmpAtr.Tag;
                        dstAtr.Type = tmpAtr.Type;
                        dstAtr.Data = tmpAtr.Data;
                        dstPts.pAtr.Add(dstAtr);
                    }
                }
                else
                {
                    dstPts.pAtr = null;
                }
                // Add boxes a copy of the struct, so reusing dstPts for the local point below
                // leaves this stored WGS point unchanged.
                Result.pWgsPts.Add(dstPts);
                // Reads the local point at the same index as the WGS point, which keeps the two
                // output lists aligned item for item.
                localPts = (cLayers.sEntPoint)(orgEnt.pLocalPts[i] ?? default(cLayers.sEntPoint));
                dstPts.X = localPts.X;
                dstPts.Y = localPts.Y;
                dstPts.Z = localPts.Z;
                // pAtr is reset in both branches because dstPts still holds the WGS point's list
                // from above. Without the reset, the local point would share it.
                if (localPts.pAtr != null)
                {
                    dstPts.pAtr = new ArrayList();
                    var loopTo3 = localPts.pAtr.Count - 1;
                    for (int j = 0; j <= loopTo3; j++)
                    {
                        tmpAtr = (cLayers.sEntAttrib)(localPts.pAtr[j] ?? default(cLayers.sEntAttrib));
                        dstAtr.Id = tmpAtr.Id;
                        dstAtr.Name = tmpAtr.Name;
                        dstAtr.Tag = tmpAtr.Tag;
                        dstAtr.Type = tmpAtr.Type;
                        dstAtr.Data = tmpAtr.Data;
                        dstPts.pAtr.Add(dstAtr);
                    }
                }
                else
                {
                    dstPts.pAtr = null;
                }
                Result.pLocalPts.Add(dstPts);
            }
            // What remains are booleans, strings and centroid triples, copied directly with no
            // list handling.
            Result.eAllowMapEdit = orgEnt.eAllowMapEdit;
            Result.lLabelInCentroid = orgEnt.lLabelInCentroid;
            Result.eClickable = orgEnt.eClickable;
            Result.eEditable = orgEnt.eEditable;
            Result.eSaveable = orgEnt.eSaveable;
            Result.eExportable = orgEnt.eExportable;
            Result.ePrintable = orgEnt.ePrintable;
            Result.pWgsCentroid.X = orgEnt.pWgsCentroid.X;
            Result.pWgsCentroid.Y = orgEnt.pWgsCentroid.Y;
            Result.pWgsCentroid.Z = orgEnt.pWgsCentroid.Z;
            Result.pLocalCentroid.X = orgEnt.pLocalCentroid.X;
            Result.pLocalCentroid.Y = orgEnt.pLocalCentroid.Y;
            Result.pLocalCentroid.Z = orgEnt.pLocalCentroid.Z;
            Result.eStyle = orgEnt.eStyle;
            Result.eParam1 = orgEnt.eParam1;
            Result.eParam2 = orgEnt.eParam2;
            return Result;
        }

        /// <summary>
        /// Copies the point's coordinates and rebuilds pAtr as a new list of copied attributes. A
        /// null pAtr stays null, and each attribute's Data reference is shared. It gives the same
        /// result as the per-point copy inside CloneEnt.
        /// </summary>
        public cLayers.sEntPoint ClonePts(cLayers.sEntPoint orgPts)
        {
            cLayers.sEntPoint Result;
            cLayers.sEntAttrib tmpAtr;
            cLayers.sEntAttrib dstAtr = default;

            // Setting the whole struct to default first leaves pAtr null unless the source has a
            // list.
            Result = default;
            Result.X = orgPts.X;
            Result.Y = orgPts.Y;
            Result.Z = orgPts.Z;
            if (orgPts.pAtr != null)
            {
                Result.pAtr = new ArrayList();
                var loopTo = orgPts.pAtr.Count - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    tmpAtr = (cLayers.sEntAttrib)(orgPts.pAtr[i] ?? default(cLayers.sEntAttrib));
                    dstAtr.Id = tmpAtr.Id;
                    dstAtr.Name = tmpAtr.Name;
                    dstAtr.Tag = tmpAtr.Tag;
                    dstAtr.Type = tmpAtr.Type;
                    dstAtr.Data = tmpAtr.Data;
                    Result.pAtr.Add(dstAtr);
                }
            }
            return Result;
        }

        /// <summary>
        /// All three fields are assigned before the return, which C# definite assignment requires
        /// because Result is never set to default. A field added to sPoint3D would stop this method
        /// from compiling until it is assigned here.
        /// </summary>
        public cLayers.sPoint3D ClonePts3D(cLayers.sPoint3D orgPts)
        {
            cLayers.sPoint3D Result;

            Result.X = orgPts.X;
            Result.Y = orgPts.Y;
            Result.Z = orgPts.Z;
            return Result;
        }

        /// <summary>
        /// Each of the four corner values is assigned, so Result is definitely assigned without a
        /// default.
        /// </summary>
        public cLayers.sEntRect CloneRect(cLayers.sEntRect orgRect)
        {
            cLayers.sEntRect Result;

            Result.X1 = orgRect.X1;
            Result.Y1 = orgRect.Y1;
            Result.X2 = orgRect.X2;
            Result.Y2 = orgRect.Y2;
            return Result;
        }

        /// <summary>
        /// Gives the same result as assigning the struct. Data is copied as a reference, so a
        /// mutable Data object is shared with the original.
        /// </summary>
        public cLayers.sEntAttrib CloneAtr(cLayers.sEntAttrib orgAtr)
        {
            cLayers.sEntAttrib Result;

            Result.Id = orgAtr.Id;
            Result.Name = orgAtr.Name;
            Result.Tag = orgAtr.Tag;
            Result.Type = orgAtr.Type;
            Result.Data = orgAtr.Data;
            return Result;
        }

        /// <summary>
        /// Returns a constant and reads no layer or header data, so it is independent of
        /// sProjectHeader.Version.
        /// </summary>
        public string GetVersion()
        {
            return "1.0";
        }

    }
}
