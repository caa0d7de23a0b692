/*
 * Describes one audio format by display name, extension and its encoder and decoder types.
 * Instances of those types are created by reflection through their public parameterless
 * constructors.
 */
using System;

namespace Renvaren.Audio
{
	public class Codec
	{
		private string m_name;
		private string m_extension;
		private Type m_encoderClass;
		private Type m_decoderClass;

		public Codec(string name, string extension, Type encoderClass, Type decoderClass)
		{
			m_name = name;
			m_extension = extension;
			m_encoderClass = encoderClass;
			m_decoderClass = decoderClass;
		}

		public AudioDecoder CreateDecoder()
		{
			// A null type means the format lacks that direction, and this is reported as
			// NotSupportedException carrying the codec name.
			if(m_decoderClass == null)
				throw new NotSupportedException(Name + " decoder not supported.");
			System.Reflection.ConstructorInfo constructor = m_decoderClass.GetConstructor(new Type[] {});
			// Without a public parameterless constructor the method returns null instead of
			// throwing, so callers may receive null.
			if(constructor != null)
				return (AudioDecoder) constructor.Invoke(new object[] {});
			else
				return null;
		}

		public AudioEncoder CreateEncoder()
		{
			if(m_encoderClass == null)
				throw new NotSupportedException(Name + " encoder not supported.");
			System.Reflection.ConstructorInfo constructor = m_encoderClass.GetConstructor(new Type[] {});
			if(constructor != null)
				return (AudioEncoder) constructor.Invoke(new object[] {});
			else
				return null;
		}

		public string Name { get { return m_name; } }
		public string Extension { get { return m_extension; } }
		public Type EncoderClass { get { return m_encoderClass; } }
		public Type DecoderClass { get { return m_decoderClass; } }
	}
}
