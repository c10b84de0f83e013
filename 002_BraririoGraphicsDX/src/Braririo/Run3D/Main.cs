/*
 * Turns a rectangular window of a raw elevation grid into a textured, lit Direct3D terrain mesh,
 * and drives the camera, screenshots and AVI capture around it. Calls must run in order. Init
 * creates the device, camera and video writer. LoadDmt stores the grid's extent, size, cell
 * resolution and sample type and opens the file. LoadTerrain reads the requested window into a
 * vertex grid and builds triangles, normals, texture and light. Render then draws each frame. The
 * map-coordinate camera methods convert between vertex units and map units through the window
 * extent, rawX, rawZ and alt_scale.
 */
namespace Braririo.Run3D
{
    using System;
    using System.IO;
    using System.Drawing;
    using Microsoft.DirectX;
    using Microsoft.DirectX.Direct3D;

    using Braririo.Avi;

    using Braririo.GraphicsDX;
    using Braririo.GraphicsDX.MaterialType;
    // Main program code
    public class Main
    {

        // -- set the application value
        public FillMode devFillMode = FillMode.Solid;
        /// <summary>
        /// Render reads these display settings on every frame, so a change takes effect on the next
        /// call.
        /// </summary>
        public bool devLighting = true;
        public TextureFilter devTextureFilter = TextureFilter.Linear;
        public bool devFogEnabled = false;
        public Color bgndColor = Color.Black;

        /// <summary>
        /// Wrapper around the Direct3D device; its device member is the raw device used throughout
        /// this class.
        /// </summary>
        DeviceDX device;
        /// <summary>
        /// The single-subset terrain mesh, rebuilt by every LoadTerrain call and null until the
        /// first load succeeds.
        /// </summary>
        MeshDX<TexturedMaterial> meshes;
        Camera cam;

        AviWriter wr;

        /// <summary>
        /// Extent, size, cell resolution and sample type of the whole DMT grid, set by LoadDmt and
        /// used by LoadTerrain to locate its window inside the file.
        /// </summary>
        double x1, y1, x2, y2;
        int cols;
        int rows;
        double resolution;
        string type;

        // --- формат входного DMT файла
        BinaryReader br;

        /// <summary>
        /// Divisor between stored heights and vertex Y: with the default 60, a height of 600
        /// becomes Y = 10, and the altitude getter and setter convert the same way.
        /// </summary>
        public float alt_scale = 60.0f;

        /// <summary>
        /// Vertex counts across and along the current terrain, and the map extent it covers;
        /// LoadTerrain sets them and the map-coordinate camera methods need them.
        /// </summary>
        public int rawX, rawZ;
        public double v2d_x1 = 0, v2d_y1 = 0, v2d_x2 = 0, v2d_y2 = 0;
        /// <summary>
        /// Highest height read by the last LoadTerrain; the large negative start lets any real
        /// value replace it.
        /// </summary>
        public float max_alt = -100000.0f;

        /// <summary>
        /// Direction of the single directional light, normalized by SetLights: the default (0, -1,
        /// -1) becomes about (0, -0.707, -0.707).
        /// </summary>
        public float light_x = 0f, light_y = -1f, light_z = -1f;

        /// <summary>
        /// Set by StartRecording and cleared by StopRecording; nothing in this class reads it.
        /// </summary>
        public bool Recording = false;



        // athemetic initialize the D3D
        public bool Init(IntPtr handle, ref string err)
        {
            // Initialize the device
            try
            {
                // Each object is created in its own try, so the error text names the one that
                // failed; the method stops at the first failure and leaves later fields unset.
                device = new DeviceDX(handle);
            }
            catch (Exception e)
            {
                err = "Exception in DeviceDX on " + e.Source + " error is " + e.Message;
                return false;
            }

            // Initialize the Camera
            try
            {
                cam = new Camera();
            }
            catch (Exception e)
            {
                err = "Exception in Camera on " + e.Source + " error is " + e.Message;
                return false;
            }

            // --- инициализация объекта для видеозаписи
            try
            {
                wr = new AviWriter();
            }
            catch(Exception e)
            {
                err = "Exception in AviWriter on " + e.Source + " error is " + e.Message;
                return false;
            }

            return true;
        }


        /// <summary>
        /// The integers are cast straight to FillMode and TextureFilter, so callers pass Direct3D
        /// enumeration values; Render applies them on the next frame.
        /// </summary>
        public bool SetViewProperties(int fill_mode, int texture_filter, ref string err)
        {
            try
            {
                devFillMode = (FillMode)fill_mode;
                devTextureFilter = (TextureFilter)texture_filter;
            }
            catch(Exception e)
            {
                err = "Exception in SetViewProperies on " + e.Source + " error is " + e.Message;
                return false;
            }
            return true;
        }


        // athemetic render the D3D all this performance
        public bool Render(float ratio, ref string err)
        {
            // The three stages below catch their own errors. A failed state setup still lets the
            // frame be drawn, and a failure in either of the first two stages makes the result
            // false.
            bool res = true;

            // --- устанавливаем режим показа
            try
            {
                // --- устанавливаем режим показа
                device.device.RenderState.FillMode = devFillMode;

                // --- устанавливаем освещение
                device.device.RenderState.Lighting = devLighting;

                // --- устанавливаем обработчик текстуры
                device.device.SamplerState[0].MagFilter = devTextureFilter;
                device.device.SamplerState[0].MinFilter = devTextureFilter;

                // Fog is set or removed on every frame, so toggling devFogEnabled needs no other
                // call.
                if (devFogEnabled == true) {
                    device.SetLinearFog(Color.LightGray, 0f, 100.0f, true);
                }
                else {
                    device.DisableFog();
                }
            }
            catch(Exception e)
            {
                err = "Exception in Render properies on " + e.Source + " error is " + e.Message;
                res = false;
            }

            // --- посылаем кадры на отображение
            try
            {
                // --- clear the scene
                device.device.Clear(ClearFlags.ZBuffer | ClearFlags.Target,
                                    bgndColor, 1.0f, 0);
                // Needs a loaded terrain: before LoadTerrain, meshes is null and this stage
                // reports an error.
                device.device.BeginScene();

                // --- update the progress
                cam.Update(device.device, ratio);

                // --- Draw the rendered appearance
                meshes.Draw(device);

                // --- end the description
                device.device.EndScene();
            }
            catch(Exception e)
            {
                err = "Exception in screen drawing on " + e.Source + " error is " + e.Message;
                res = false;
            }

            // --- send to back buffer
            try
            {
                // A failed Present leaves the result unchanged. Instead the device is polled, and
                // reset when it allows it, until it is usable or 1001 polls have failed.
                device.device.Present();
            }
            catch
            {
                // handle the invalid device situation
                int c = 0;
                while (TestCooperativeLevel(ratio) == false) {
                    c++;
                    if (c > 1000) { break; }
                }
            }
            return res;
        }


        // athemetic to show the DeviceState
        bool TestCooperativeLevel(float ratio)
        {
            // Returns true when the device is usable and false while it is still lost; when it can
            // be reset, it is reset and counted as usable.
            try
            {
                device.device.TestCooperativeLevel();
                return true;
            }
            catch (DeviceLostException d)
            {
                return false;
            }
            catch (DeviceNotResetException d)
            {
                try
                {
                    string err = "";
                    Reset(ratio, ref err);
                    return true;
                }
                catch (DeviceLostException dd)
                {
                    return false;
                }
            }
        }



        // --- перегружает оъект заново
        public bool Reset(float ratio, ref string err)
        {
            try
            {
                // A Direct3D device reset discards render and light state, so the light is set up
                // again afterwards.
                device.Reset();
                SetLights();
            }
            catch (Exception e)
            {
                err = "Exception in Reset on " + e.Source + " error is " + e.Message;
                return false;
            }

            return true;
        }


        // --- уничтожение объекта
        public void Dispose()
        {
            // Only drops references and disposes the raw device. Any exception is swallowed,
            // including the one raised when Init never ran and device is null.
            try
            {
                wr = null;
                cam = null;
                meshes = null;
                device.device.Dispose();
                device = null;
            }
            catch
            {
            }
        }


        // Load a Dmt from file
        public bool LoadDmt(double x1, double y1, double x2, double y2, int cols, int rows, double resolution, string type, 
                                                               string dmt_file, ref string err)
        {
            // Only records the grid description and opens the file. No data is read until
            // LoadTerrain, which needs these values and the reader.
            this.x1 = x1;
            this.y1 = y1;
            this.x2 = x2;
            this.y2 = y2;
            this.cols = cols;
            this.rows = rows;
            this.resolution = resolution;
            this.type = type;

            try
            {
                FileStream file = new FileStream(dmt_file, FileMode.Open, FileAccess.Read);
                br = new BinaryReader(file);
            }
            catch (Exception e)
            {
                err = "Exception in LoadDmt on " + e.Source + " error is " + e.Message;
                return false;
            }

            return true;
        }


        // --- закрывание Dmt файла
        public bool CloseDmt(ref string err)
        {
            try
            {
                // Safe to call when no file was opened.
                if (br != null)
                {
                    br.Close();
                }
            }
            catch (Exception e)
            {
                err = "Exception in Close DMT file <CloseDmt> on " + e.Source + " error is " + e.Message;
                return false;
            }
            return true;
        }


        // Load a terrain grid
        public bool LoadTerrain(double x1, double y1, double x2, double y2, Stream s, ref string err)
        {
            int faceCount, vertexCount, sampleSize;

            try
            {
                v2d_x1 = x1;
                v2d_y1 = y1;
                v2d_x2 = x2;
                v2d_y2 = y2;
                max_alt = -100000.0f; // --- устанавливаем минимальную высоту

                // Window size in vertices. A window 100 units wide at resolution 10 gives rawX =
                // 10; with rawZ also 10, the mesh holds 100 vertices and 9 × 9 × 2 = 162
                // triangles.
                rawX = (int)Math.Floor((x2 - x1) / resolution);
                rawZ = (int)Math.Floor((y2 - y1) / resolution);
                faceCount = (rawX - 1) * (rawZ - 1) * 2;
                vertexCount = rawX * rawZ;
            }
            catch (Exception e)
            {
                err = "Exception in input properties on " + e.Source + " error is " + e.Message;
                return false;
            }

            // The previous mesh is released before a new one is built; a failure here is ignored
            // so loading continues.
            if (meshes != null)
            {
                try
                {
                    meshes.MyMesh.Dispose();
                    meshes.MyMesh = null;
                    meshes = null;
                }
                catch { }
            }

            try
            {

                meshes = new MeshDX<TexturedMaterial>(1);

                // Use32Bit allows index values above 65,535, and managed memory keeps the buffers
                // across a device reset.
                meshes.MyMesh = new Microsoft.DirectX.Direct3D.Mesh(
                    faceCount,
                    vertexCount,
                    MeshFlags.Managed | MeshFlags.Use32Bit,
                    VertexS.GetVertexElements,
                    device.device
                    );
            }
            catch (Exception e)
            {
                err = "Exception in new MeshDX<TexturedMaterial> on " + e.Source + " error is " + e.Message;
                return false;
            }
            // --- variable declare
            sampleSize = 2;
            // An unknown type string keeps a sample size of 2 but reads nothing later, so every
            // vertex gets height 0.
            bool rowOutside = false, colOutside = false, reseek = false;

            switch (type)
            {
                case "DTED1":
                case "short":
                    sampleSize = 2;
                    break;
                case "DTED2":
                case "float":
                    sampleSize = 4;
                    break;
            }

            // --- write our heightmap data
            int baseRow, baseCol;
            // Offsets of the window's first sample in the file: rows count down from the grid's
            // top edge, columns right from its left edge. With grid y2 = 1000, window y2 = 950 and
            // resolution 10, baseRow is 5.
            try
            {
                // --- определям координаты считывания
                baseRow = (int)Math.Floor((this.y2 - y2) / resolution);
                baseCol = (int)Math.Floor((x1 - this.x1) / resolution);
            }
            catch (Exception e)
            {
                err = "Exception in base sample on " + e.Source + " error is " + e.Message;
                return false;
            }

            try
            {
                // --- заполнение вершин данными
                VertexS[] vertices = meshes.LockVertexBuffer<VertexS>();
                // zigrid and xigrid start one before the base row and column because each is
                // incremented before use.
                float alt = 0.0f; int zigrid;
                zigrid = baseRow - 1;
                for (int j = 0; j < rawZ; j++)
                {
                    zigrid++;
                    // A row outside the file grid gives height 0 for all its vertices and skips
                    // reading and column tracking.
                    if (zigrid >= 0 && zigrid < rows)
                    {
                        rowOutside = false;
                    }
                    else
                    {
                        rowOutside = true; // --- для проверки непопадания в сетку
                    }

                    int xigrid = baseCol - 1;

                    // --- сделанный когда-то ужас - вычитание поинтов с права
                    for (int i = rawX - 1; i >= 0; i--)
                    {

                        // i runs right to left while xigrid rises, so each row's first file column
                        // lands on the rightmost vertex, i = rawX - 1.
                        reseek = false; // --- только один переход
                        alt = 0.0f;
                        if (rowOutside == false)
                        {
                            xigrid++;
                            // A column outside the file grid also gives height 0.
                            if (xigrid >= 0 && xigrid < cols)
                            {
                                colOutside = false;
                            }
                            else
                            {
                                colOutside = true;
                            }

                            // --- выборка данных только если в зоне поиска
                            if (colOutside == false)
                            {
                                if (reseek == false)
                                {
                                
                                    // Byte offset of a sample in the row-major file: row 5, column
                                    // 7 of a 200-column grid of 2-byte samples is (5 × 200 + 7) ×
                                    // 2 = 2014. reseek is cleared on each pass, so every sample is
                                    // sought.
                                    long pos = (zigrid * cols + xigrid) * sampleSize;
                                    br.BaseStream.Seek(pos, SeekOrigin.Begin);
                                    reseek = true;
                                }

                                switch (type)
                                {
                                    case "DTED1":
                                    case "short":
                                        // Short samples become floats; the value kept is the raw
                                        // height, before alt_scale divides it.
                                        alt = br.ReadInt16();
                                        break;
                                    case "DTED2":
                                    case "float":
                                        alt = br.ReadSingle();
                                        break;
                                }
                            }
                        }

                        // Cells outside the grid count as 0 here too.
                        if (alt > max_alt)
                        {
                            max_alt = alt;
                        }
                        // Vertices are indexed by j*rawX+i, the row-major layout; the index
                        // buffer uses the same stride.
                        // Integer division centres the grid on the origin, and U runs from 1 down
                        // because i counts from the right.
                        vertices[j * rawX + i] = new VertexS(
                            i - (rawX - 1) / 2, alt / alt_scale, j - (rawZ - 1) / 2, 0.0f, 0.0f, 0.0f,
                            1.0f - (float)i / (float)rawX, (float)j / (float)rawZ                                                                          
                            );
                    }
                }

                // --- записываем буффер обратно
                meshes.UnlockVertexBuffer();
            }
            catch (Exception e)
            {
                err = "Exception in vertex data on " + e.Source + " error is " + e.Message;
                return false;
            }

            // --- write indexes
            try
            {
                // Two triangles per grid cell, six indices each. For rawX = 10, the cell at row 0,
                // column 0 gives (0, 10, 1) and (1, 10, 11), which share the edge from vertex 1 to
                // vertex 10.
                int[] indexes = meshes.LockIndexBuffer<int>();
                int offset = 0;
                for (int i = 0; i < rawZ - 1; i++)
                {
                    for (int j = 0; j < rawX - 1; j++)
                    {
                        indexes[offset] = i * rawX + j; offset++;
                        indexes[offset] = ((i + 1) * rawX) + j; offset++;
                        indexes[offset] = i * rawX + (j + 1); offset++;

                        indexes[offset] = i * rawX + (j + 1); offset++;
                        indexes[offset] = (i + 1) * rawX + j; offset++;
                        indexes[offset] = ((i + 1) * rawX) + (j + 1); offset++;
                    }
                }
                meshes.UnlockIndexBuffer();
            }
            catch (Exception e)
            {
                err = "Exception in index data on " + e.Source + "error is " + e.Message;
                return false;
            }

            // --- calc. normals
            try
            {
                // Normals depend on the finished vertex and index buffers, so this step must
                // follow both.
                meshes.ComputeNormal();
            }
            catch (Exception e)
            {
                err = "Exception in computenormals on " + e.Source + " error " + e.Message;
                return false;
            }


            // This is our terrain material
            try
            {
                TexturedMaterial mtrl = new TexturedMaterial();
                mtrl.SetDiffuse(Color.White);
                mtrl.SetAmbient(Color.Gray);
                // The texture comes from the caller's stream and covers the whole grid through the
                // U and V set on each vertex.
                mtrl.Tex = TextureUtility.CreateTextureFromStream(device, s);
                meshes.SetMaterial(0, mtrl);
            }
            catch (Exception e)
            {
                err = "Exception in SetMaterial on " + e.Source + " error is " + e.Message;
                return false;
            }


            try
            {
                // --- что-то с макс высотой
                if (max_alt == -100000.0f) { max_alt = 0.0f; }
                // The camera receives the grid size and the top height in vertex units.
                cam.SetTerrainProperites(rawX, rawZ, max_alt / alt_scale);

                // --- Draw lights
                SetLights();
            }
            catch (Exception e)
            {
                err = "Exception in setting cams and light on " + e.Source + " error is " + e.Message;
                return false;
            }

            return true;
        }


        // athemetic Draw Lights
        public void SetLights()
        {
            // Lighting and specular are forced on here, but Render sets Lighting from devLighting
            // on every frame.
            device.device.RenderState.Lighting = true;
            device.device.RenderState.SpecularEnable = true;                    // Specular enable

            // point the light down..
            Vector3 ln = new Vector3(light_x, light_y, light_z);
            ln.Normalize();


            // Only light 0 is used; Update sends these settings to the device.
            device.device.Lights[0].Type = LightType.Directional;
            device.device.Lights[0].Direction = ln;

            device.device.Lights[0].Diffuse = Color.White;
            device.device.Lights[0].Specular = Color.White;
            device.device.Lights[0].Enabled = true;

            device.device.Lights[0].Update();
        }


        // Function to move the camera
	    public void MoveCameraView(float mouse_xAxis, float mouse_yAxis)
        {
            // Mouse deltas are divided by 5, so a delta of 10 turns the camera by 2.
            cam.MoveCameraLeftRight(mouse_xAxis/5.0f);
            cam.MoveCameraUpDown(mouse_yAxis/5.0f);
        }


        // Function to zoom the camera in or out
        public void ZoomCameraView(float z, int shift)
        {
            // определяем нрмаь
            float y = 0;
            // The step grows with the wheel amount: z = 3 gives dist = 5. Without shift, the
            // camera also moves by dist on the second axis, -dist when zooming forward and +dist
            // when zooming back.
            float dist = 2.0f + Math.Abs(z);

            // --- если зум вперед
            if (z > 0.0f){
                cam.MoveCameraPosition( 0f, y,   dist );

                // --- если зумим без зажатого shift - выше
                if (shift < 1)
                {
                    cam.MoveCameraPosition(0f, -dist, 0f);
                }
            }
            else
            {
                cam.MoveCameraPosition( 0f, y, -dist );
                if (shift < 1)
                {
                    cam.MoveCameraPosition(0f, dist, 0f);
                }
            }
        }


        // --- Function to move the camera
        public void MoveCameraPosition(string key, int speedfactor)
        {
            // The step is 2 times speedfactor, so a factor of 3 moves 6 units; a key not listed
            // does nothing. Q, Y and Z move along the second axis.
            float y = 0.0f;
            float speed = 2.0f;
            speed *= speedfactor;

            switch (key) {
                case "Up":
                case "W":
                    cam.MoveCameraPosition(0.0f, y, speed);
                    break;
                case "Down":
                case "S":
                    cam.MoveCameraPosition(0.0f, y, -speed);
                    break;
                case "Left":
                case "A":
                    cam.MoveCameraPosition(-speed, y, 0.0f);
                    break;
                case "Right":
                case "D":
                    cam.MoveCameraPosition(speed, y, 0.0f);
                    break;
                case "Q":
                    cam.MoveCameraPosition(0.0f, speed, 0.0f);
                    break;
                case "Y":
                case "Z":
                    cam.MoveCameraPosition(0.0f, -speed, 0.0f);
                    break;
            }
        }


        // --- устанавливаем вид по умолчанию
        public void SetDefaultView()
        {
            cam.ResetToDefault(device.device);
        }


        // --- устанавливаем вид в сторону камеры
        public void LookMap(Camera.CardinalDirections c, bool look_to)
        {
            cam.LookMap(c, look_to);
        }


        // --- узнаем где находится камера по карте в координатах карты
        public void Get2dCameraPosition(ref double x, ref double y)
        {
            // Reverses the LoadTerrain layout, where vertex X grows toward the v2d_x1 edge and Z
            // toward the v2d_y1 edge. A camera at X = rawX / 2 maps to v2d_x1, and one at Z =
            // -rawZ / 2 maps to v2d_y2. Integer division truncates the half sizes first.
            float rawxh = rawX/2, rawzh = rawZ/2;
            float rawnx = -rawX/2, rawnz = -rawZ/2;
            double scaleX = (v2d_x2 - v2d_x1)/(double)rawX;
            double scaleZ = (v2d_y2 - v2d_y1)/(double)rawZ;

            Vector3 v = cam.Position;

            x = v2d_x1 + ((rawxh - v.X) * scaleX);
            y = v2d_y2 - ((v.Z - rawnz) * scaleZ);
        }


        // --- устанавливаем расположение камеры по координатам карты
        public void Set2dCameraPosition(double x, double y)
        {
            // Maps the window centre to camera 0 and scales map units to vertex units, matching
            // Get2dCameraPosition: x = v2d_x1 gives cam.x = rawX / 2.
            double xh = (v2d_x1 + v2d_x2) / 2.0;
            double zh = (v2d_y1 + v2d_y2) / 2.0;

            double scaleX = (double)rawX / (v2d_x2 - v2d_x1);
            double scaleZ = (double)rawZ / (v2d_y2 - v2d_y1);

            cam.x = (float)(xh - x) * (float)scaleX;
            cam.z = (float)(zh - y) * (float)scaleZ;
        }


        // --- узнаем в каком направлении смотрит камера
        public double Get2dCameraDirection(bool deg)
        {
            // Heading is offset by 180 degrees and wrapped into 0 to 360, so a heading of 90
            // returns 270.
            double head =  cam.Heading - 180.0f;
            if (head < 0) { head = 360.0 + head; }

            if (deg == true)
            {
                return head;
            }
            else
            {
                return Geometry.DegreeToRadian((float)head);
            }
        }


        // --- устанавливаем направление камеры
        public void Set2dCameraDirection(float degrees)
        {
            // Undoes Get2dCameraDirection's offset without wrapping: 270 is stored as 450.
            cam.Heading = degrees + 180.0f;
        }


        // --- узнаем высоту камеры по карте положения камеры
        public double Get2dCameraAltitude()
        {
            // A camera at Y = 10 with the default alt_scale reports 600.
            return cam.Position.Y * alt_scale;
        }


        // --- устанавливаем высоту камеры на карте положения камеры
        public void Set2dCameraAltitude(float alt)
        {
            cam.y = alt / alt_scale;
        }


        // --- узнаем угол наклона камеры на карте положения камеры
        public double Get2dCameraPitch()
        {
            return cam.Pitch;
        }


        // --- устанавливаем угол наклона камеры на карте положения камеры
       public void Set2dCameraPitch(float degrees)
        {
            cam.Pitch = degrees;
        }


        // --- Сохраняем результат в файл с типом
        public void SaveToFile(string filename, ImageFileFormat i)
        {
            // Copies back buffer 0 of swap chain 0 and releases the surface after saving.
            Surface s = device.device.GetBackBuffer(0, 0, BackBufferType.Mono);
            if (s != null) { SurfaceLoader.Save(filename, i, s); s.Dispose(); s = null; }
        }

        // --- Сохраняем результат в файл с типом BMP 
        public void SaveToBmpFile(string filename)
        {
            Surface s = device.device.GetBackBuffer(0, 0, BackBufferType.Mono);
            if (s != null) { SurfaceLoader.Save(filename, ImageFileFormat.Bmp, s); s.Dispose(); s = null; }
        }


        // --- открываем avi файл с указанным именем для видеозаписи
        public void StartRecording(string filename, uint framerate)
        {
            // Init must have run so the writer exists. Frames are then added one at a time with
            // ImageToRecording until StopRecording.
            wr.Open(filename, framerate);
            Recording = true;
        }


        // --- закрытие файла
        public void StopRecording()
        {
            wr.Close();
            Recording = false;
        }


        // --- добавить кадр в видеозапись
        public void ImageToRecording(Bitmap b)
        {
            wr.AddFrame(b);
        }
    }
}
