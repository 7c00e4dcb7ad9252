Imports System.Collections.Generic
Imports License.Common

Namespace IdentifierComparison
''' <summary>
''' Declared Friend, so only this assembly can implement or call it; both lists carry
''' InstallIdentifier values.
''' </summary>
Friend Interface IIdentifierComparer
    ''' <summary>
    ''' Есть ли для данных активирующей информации (сюда передаем данные суретти, там - набор ) необходимость переактивации лицензии
    ''' </summary>
    ''' <returns>Есть-нет. На большее реакция не расчитана</returns>
    Function MatchesIdentifiers(ByVal noLongerValid As IList(Of InstallIdentifier), ByVal newlyValid As IList(Of InstallIdentifier)) As Boolean
End Interface
End Namespace
