Imports System.Collections.Generic
Imports License.Common

Namespace License.ClientSide
''' <summary>
''' этот интерфейс реализуется объектом, вычисляющим идентификаторы установки.
''' Алгоритм вычисления идентификаторов - закрытый, Заметьте - после сборки dll сложно отследить, как находится конкретна величина.
''' </summary>
Public Interface IIdentifierFinder
    ''' <summary>
    ''' Название компонента (для логов). Разработчик может поменять
    ''' </summary>
    ReadOnly Property Name As String

    ''' <summary>
    ''' Yields this machine's installation identifiers, the same InstallIdentifier type whose lists
    ''' the identifier comparer matches against each other.
    ''' </summary>
    Function GetIdentifiers() As IList(Of InstallIdentifier)
End Interface
End Namespace
