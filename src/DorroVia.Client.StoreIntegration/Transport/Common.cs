/*
 * Frames objects for the socket and unframes them. A frame is an eight-byte total length in
 * BitConverter's byte order, then a 20-byte SHA-1 hash of the payload, then the BinaryFormatter
 * payload. A 100-byte payload gives a length field of 128. Unframing checks that the received
 * count equals the length field and that the hash matches before it deserializes, and the nested
 * binder limits the rebuilt types to ServiceRequest and ServiceResponse. The client and the
 * listener use this pair in both directions.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Net.Sockets;
using System.Reflection;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using log4net;

namespace DorroVia.Client.StoreIntegration.Transport
{
    /// <summary>
    /// Utility class
    /// </summary>
    internal static class Common
    {
        public static byte[] SerializeAndPackage(object request, ILog logger)
        {
            // Turn the request into an byte[]
            MemoryStream binaryMemoryStream = new MemoryStream();
            BinaryFormatter binaryFormatter = new BinaryFormatter();
            binaryFormatter.Serialize(binaryMemoryStream, request);

            // Create a hash of the request and store it with the request
            SHA1Managed sha1 = new SHA1Managed();
            byte[] serializedRequest = binaryMemoryStream.ToArray();
            byte[] hashRequest = sha1.ComputeHash(serializedRequest);

            if (logger.IsDebugEnabled)
            {
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < hashRequest.Length; i++)
                {
                    // The hex string goes to the debug log only; nothing compares it.
                    sb.AppendFormat(@"{0:X}", hashRequest[i]);
                }
                logger.DebugFormat(@"SerializeAndPackage; SHA1 Hash = {0}", sb);
            }

            // We put a length as an eight byte chunk on the front
            long byteToWrite = binaryMemoryStream.Length + 28;
            byte[] toWrite = new byte[byteToWrite];
            byte[] length = BitConverter.GetBytes(byteToWrite);

            for (int i = 0; i < 8; i++) toWrite[i] = length[i];

            for (int i = 0; i < 20; i++) toWrite[i + 8] = hashRequest[i];

            for (int i = 0; i < serializedRequest.Length; i++) toWrite[i + 28] = serializedRequest[i];

            return toWrite;
        }

        public static object UnpackageAndDeserialize(byte[] received, long receivedLength, ref string failReason, ILog logger)
        {
            // we need to see if the length is a mismatch
            if (receivedLength <= 28)
            {
                // A frame must hold the 28 header bytes and at least one payload byte.
                failReason = string.Format("Bad Response Received; Incomplete Header (Only {0} Bytes Received)", receivedLength);
                return null;
            }

            Int64 length = System.BitConverter.ToInt64(received, 0);
            // The count must match exactly, so a frame followed by extra bytes is rejected just
            // like a short one. The array itself may be longer than receivedLength.
            if (receivedLength != length)
            {
                failReason = string.Format("Bad Response Received; Message Size Incorrect (Expecting {0}, Received {1})", length, receivedLength);
                return null;
            }

            // generate a checksum and see if they match
            SHA1Managed sha1 = new SHA1Managed();
            // The hash is recomputed over the payload only, from offset 28 to the frame length,
            // and the loop below compares it byte by byte with the stored hash at offsets 8 to 27.
            byte[] binaryTest = sha1.ComputeHash(received, 28, (int)(length - 28));

            if (logger.IsDebugEnabled)
            {
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < binaryTest.Length; i++)
                {
                    sb.AppendFormat(@"{0:X}", binaryTest[i]);
                }
                logger.DebugFormat(@"UnpackageAndDeserialize; SHA1 Hash = {0}", sb);
            }

            for (int i = 0; i < 20; i++)
            {
                if (received[i + 8] != binaryTest[i])
                {
                    failReason = @"Bad Response Received; Message Hash Not Equal";
                    // rejection
                    return null;
                }
            }

            BinaryFormatter formatter = new BinaryFormatter();
            // With this binder, Deserialize throws a SerializationException to the caller when the
            // payload names any type other than the two allowed.
            formatter.Binder = new ServiceTypesBinder();
            MemoryStream anotherStream = new MemoryStream(received, 28, (int)(length - 28));

            return formatter.Deserialize(anotherStream);
        }

        /// <summary>
        /// Binds a message's types to the service request and response alone, so no other type is built from network data
        /// </summary>
        sealed class ServiceTypesBinder : SerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                foreach (Type allowed in new Type[] { typeof(ServiceRequest), typeof(ServiceResponse) })
                {
                    // Matches on the full type name and the simple assembly name, so a stream that
                    // names a different assembly version or culture still binds.
                    if (allowed.FullName == typeName && allowed.Assembly.GetName().Name == new AssemblyName(assemblyName).Name) return allowed;
                }

                throw new SerializationException(string.Format("Bad Message Received; Type Not Allowed ({0})", typeName));
            }
        }
    }
}
