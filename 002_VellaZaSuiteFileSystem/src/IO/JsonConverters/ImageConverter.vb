' Stores Bitmap and Image values in JSON as a Base64 string of their encoded image bytes, and
' rebuilds a Bitmap from that string when reading.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json

Namespace IO.JsonConverters
	''' <summary>
	''' Converts source Bitmap/Image to Base64 string for Json serialization.
	''' </summary>
	Public Class ImageConverter
		Inherits JsonConverter
		Public Overrides Function CanConvert(ByVal objectType As Type) As Boolean
			Return objectType Is GetType(Bitmap) OrElse objectType Is GetType(Image)
		End Function

		Public Overrides Function ReadJson(ByVal reader As JsonReader, ByVal objectType As Type, ByVal existingValue As Object, ByVal serializer As JsonSerializer) As Object
			' A JSON null gives Nothing; any other token is expected to be a Base64 string.
			If reader.TokenType = JsonToken.Null Then Return Nothing
			Return CType(Image.FromStream(New MemoryStream(Convert.FromBase64String(DirectCast(reader.Value, String)))), Bitmap)
		End Function

		Public Overrides Sub WriteJson(ByVal writer As JsonWriter, ByVal value As Object, ByVal serializer As JsonSerializer)
			Dim img As Bitmap = CType(value, Bitmap)
			' A JPEG source stays JPEG; any other raw format, such as BMP or GIF, is re-encoded as
			' PNG.
			Dim imgFormat As ImageFormat = If(img.RawFormat.Equals(ImageFormat.Jpeg), ImageFormat.Jpeg, ImageFormat.Png)
			Using stream As New MemoryStream()
				img.Save(stream, imgFormat)
				writer.WriteValue(Convert.ToBase64String(stream.ToArray()))
			End Using
		End Sub
	End Class
End Namespace
