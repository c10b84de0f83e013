using System;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// camera object
    /// </summary>
    public class Camera
    {
        /// <summary>
        /// position structure
        /// </summary>
        public float x, y, z;

        /// <summary>
        /// Terrain width, depth and maximum height in world units, set by SetTerrainProperites;
        /// they stay zero until it is called.
        /// </summary>
        private float tw, th, max_altitude;
        private float heading;
        private float pitch;
        private float fov;
        private float nearPlane;
        private float farPlane;
        /// <summary>
        /// Divides mouse pitch input and scales the vertical offset of the look-at target, so it
        /// changes both pitch speed and steepness.
        /// </summary>
        private float sensibilityx;
        private float aspect;
        private float zoom;

        private Matrix viewmat;
        private Matrix projmat;

        private Vector3 vecPosition;
        private Vector3 vecTarget;

        /// <summary>
        /// create a camera
        /// </summary>
        public Camera()
        {
            // A heading of pi faces down the negative Z axis, because the target is offset by (sin
            // heading, cos heading).
            heading = (float)Math.PI;
            pitch = -1;
            sensibilityx = 4;
            fov = (float)Math.PI / 3.0f;
            nearPlane = 1;
            farPlane = 1000;
            zoom = 1;
            viewmat = Matrix.Identity;
            // The projection starts with an aspect of 1 until Update supplies the real ratio.
            projmat = Matrix.PerspectiveFovLH(fov, zoom, nearPlane, farPlane);

        }

        /// <summary>
        /// set values for terrain
        /// </summary>
        /// <param name="tw"></param>
        /// <param name="th"></param>
        /// <param name="max_altitude"></param>
        public void SetTerrainProperites(int tw, int th, float max_altitude)
        {
            this.tw = tw; this.th = th; this.max_altitude = max_altitude;
            // Resets the position and angles every time the terrain properties change.
            DefaultValues();
        }

        /// <summary>
        /// default values
        /// </summary>
        public void DefaultValues()
        {
            x = 0;
            // The camera starts at the maximum terrain height above the origin, with pitch level.
            y = max_altitude;
            z = 0;
            heading = (float)Math.PI;
            pitch = 0;
            zoom = 1;
        }

        /// <summary>
        /// moving around the y axis
        /// </summary>
        /// <param name="deltaHeading"></param>
        public void MoveCameraLeftRight(float deltaHeading)
        {
            // Input is in degrees. One adjustment wraps the heading, so a single step larger than
            // 360 degrees can leave it outside 0 to 2 pi.
            heading += Geometry.DegreeToRadian(deltaHeading);

            // keep between 0 and 360
            if (heading > (2 * Math.PI))
            {
                heading -= ((float)2 * (float)Math.PI);
            }

            if (heading < 0)
            {
                heading += ((float)2 * (float)Math.PI);
            }
        }

        /// <summary>
        /// moving around the x axis
        /// </summary>
        /// <param name="deltaPitch"></param>
        public void MoveCameraUpDown(float deltaPitch)
        {
            // The input is divided by sensibilityx, so 40 degrees of input turns the camera by 10
            // degrees.
            pitch += Geometry.DegreeToRadian(deltaPitch / sensibilityx);

            // only let the user go 90 up or down
            if (pitch > ((float)Math.PI / 2))
            {
                // Pitch is held to plus or minus 90 degrees, so the view direction never flips
                // past vertical.
                pitch = ((float)Math.PI / 2);
            }

            if (pitch < (float)(-Math.PI / 2))
            {
                pitch = (float)-(Math.PI / 2);
            }
        }

        /// <summary>
        /// move in the terrain
        /// </summary>
        /// <param name="mx">x axis</param>
        /// <param name="my">y axis</param>
        /// <param name="mz">z axis</param>
        public void MoveCameraPosition(float mx, float my, float mz)
        {
            // move on z axis based on angle player is facing

            x += mx * (float)Math.Cos(heading) + mz * (float)Math.Sin(heading);
            y += my;
            // Moves relative to the heading. With heading 0, mz goes along +Z and mx along +X;
            // with heading pi/2, mz goes along +X. The mx terms keep sideways motion
            // perpendicular to the heading.
            z += mz * (float)Math.Cos(heading) - mx * (float)Math.Sin(heading);
        }

        /// <summary>
        /// used to look the terrain or to see out from a specific direction outside the terrain
        /// </summary>
        /// <param name="c"></param>
        /// <param name="look_to"></param>
        public void LookMap(CardinalDirections c, bool look_to)
        {
            switch (c)
            {
                case CardinalDirections.north:
                    if (!look_to)
                    {
                        x = 0f;
                        y = max_altitude * 1.5f;
                        // North places the camera at the -Z edge, 1.5 times the maximum altitude
                        // up, facing +Z with a slight downward pitch.
                        z = -th / 2f;
                        heading = 0;
                        // With sensibilityx at 4 this gives -0.125 radians, about 7 degrees down.
                        pitch = -0.5f / sensibilityx;
                    }
                    else { heading = (float)Math.PI; }
                    break;

                case CardinalDirections.south:
                    if (!look_to)
                    {
                        x = 0f;
                        y = max_altitude * 1.5f;
                        z = th / 2f;
                        heading = (float)Math.PI;
                        pitch = -0.5f / sensibilityx;
                    }
                    else { heading = 0; }
                    break;

                case CardinalDirections.east:
                    if (!look_to)
                    {
                        x = tw / 2f;
                        y = max_altitude * 1.5f;
                        z = 0f;
                        // Heading 3pi/2 gives a target offset of (-1, 0), so from the +X edge the
                        // camera faces back toward the centre.
                        heading = (float)Math.PI * 3f / 2f;
                        pitch = -0.5f / sensibilityx;
                    }
                    else { heading = (float)Math.PI / 2; }
                    break;

                case CardinalDirections.west:
                    if (!look_to)
                    {
                        x = -tw / 2f;
                        y = max_altitude * 1.5f;
                        z = 0f;
                        heading = (float)Math.PI / 2f;
                        pitch = -0.5f / sensibilityx;
                    }
                    else { heading = (float)Math.PI * 3f / 2f; }
                    break;

                case CardinalDirections.air:
                    x = 0;
                    // Height grows with the terrain depth. For example, th = 10 gives 7 times 2.3,
                    // which is 16.1; th = 20 gives 14 times 1.5, which is 21; larger terrains keep
                    // 0.7 times th.
                    y = th * 0.7f;
                    // The non-short-circuit & gives the same result as && here, because both sides
                    // are plain comparisons.
                    if (th > 0 & th < 11) y *= 2.3f;
                    if (th > 10 & th < 21) y *= 1.5f;
                    // The camera sits beyond the +Z edge at th / 1.2 and faces -Z, back over the
                    // terrain.
                    z = th / 1.2f;
                    heading = (float)Math.PI;
                    pitch = -0.8f / sensibilityx;
                    break;
            }
        }

        /// <summary>
        /// point to look at mapping
        /// </summary>
        public enum CardinalDirections
        {
            /// <summary>
            /// The explicit values start at 1, so a default (zero) value matches none of the cases
            /// and LookMap leaves the camera unchanged.
            /// </summary>
            north = 1,
            south = 2,
            east = 3,
            west = 4,
            air = 5,

        }

        /// <summary>
        /// update each frame
        /// </summary>
        /// <param name="device"></param>
        /// <param name="ratio"></param>
        public void Update(Microsoft.DirectX.Direct3D.Device device, float ratio)
        {
            vecPosition = new Vector3(x, y, z);
            vecTarget = vecPosition;
            // The target is one unit away horizontally. The vertical offset is sin(pitch) times
            // sensibilityx, so at pitch -0.125 it is about -0.5.
            vecTarget.X += (float)Math.Sin(heading) * 1f;
            vecTarget.Y += (float)Math.Sin(pitch) * sensibilityx;
            vecTarget.Z += (float)Math.Cos(heading) * 1f;

            // Up is fixed to +Y. Because the horizontal offset always has length 1, the look
            // direction never lines up with the up vector, even at plus or minus 90 degrees of
            // pitch.
            viewmat = Matrix.LookAtLH(vecPosition, vecTarget, new Vector3(0, 1, 0));
            aspect = ratio;

            // The aspect ratio is stored here and reused by ResetToDefault.
            projmat = Matrix.PerspectiveFovLH(fov, aspect, nearPlane, farPlane);

            device.Transform.View = viewmat;
            device.Transform.Projection = projmat;
        }

        /// <summary>
        /// reset to default position
        /// </summary>
        /// <param name="device"></param>
        public void ResetToDefault(Microsoft.DirectX.Direct3D.Device device)
        {
            DefaultValues();
            vecPosition = new Vector3(x, y, z);
            vecTarget = vecPosition;
            vecTarget.X += (float)Math.Sin(heading) * 1f;
            // This scales the vertical offset by 1 instead of sensibilityx, unlike Update; pitch
            // is 0 after DefaultValues, so both give a level view.
            vecTarget.Y += (float)Math.Sin(pitch) * 1f;
            vecTarget.Z += (float)Math.Cos(heading) * 1f;

            viewmat = Matrix.LookAtLH(vecPosition, vecTarget, new Vector3(0, 1, 0));

            // Before the first Update, aspect is still 0, which gives a degenerate projection.
            projmat = Matrix.PerspectiveFovLH(fov, aspect, nearPlane, farPlane);

            device.Transform.View = viewmat;
            device.Transform.Projection = projmat;
        }

        #region properties
        /// <summary>
        /// get the camera horizontal angle
        /// </summary>
        public float Heading
        {
            get { return Geometry.RadianToDegree(heading); }
            // Setting the heading does not wrap it into 0 to 360 degrees.
            set { heading = Geometry.DegreeToRadian(value); }
        }

        /// <summary>
        /// get the camera vertical angle
        /// </summary>
        public float Pitch
        {
            get { return Geometry.RadianToDegree(pitch); }
            // Setting the pitch is not clamped, unlike MoveCameraUpDown.
            set { pitch = Geometry.DegreeToRadian(value); }
        }

        /// <summary>
        /// get the view matrix
        /// </summary>
        public Matrix View
        {
            get { return viewmat; }
        }

        /// <summary>
        /// set and get the position of the camera
        /// </summary>
        public Vector3 Position
        {
            get { return vecPosition; }
            
            // The setter also moves x, y and z, so the next Update keeps it.
            set { vecPosition = value; x = value.X; y = value.Y; z = value.Z; } 
        }

        /// <summary>
        /// get the targeted position of the camera
        /// </summary>
        public Vector3 Target
        {
            get { return vecTarget; }
        }
        #endregion
    }
}
